' Checks the controls of a BasicDataWindow against rule strings stored on each control, for one
' check level at a time. CheckItem walks dw.ControlsList and handles four groups: editable
' controls, images, documents and grids. For each, it looks for a tag such as "c<level>-prompt:",
' "-prompt1:" or "-prompt2:" in the must-input or validation text. Grid columns also accept
' "-cell", "-cellprompt", "-cellprompt1" and "-cellprompt2" forms. The text after the colon is
' evaluated through dw.ExecuteExpression, or through the grid's GetExpressionValue for a single
' row. A plain "prompt" failure shows an error box and stops at once. "prompt1" and "prompt2"
' failures are collected and put to the user as Yes/No questions after the scan, and with
' ShowPrompt False the first failure of any kind is returned in PromptMsg with no dialog.
Imports System.Data.SqlClient
Imports System.Security
Imports Easy.Win.Input
Imports Easy.Win.ChartDetail
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports Easy.Win.FC
Partial Module ModBase
    ''' <summary>
    ''' Returns True when every matching rule passes, or when the user answers Yes to every
    ''' collected warning. CheckLevel is inserted into the tag patterns, so "1" selects "c1-…" tags.
    ''' With ShowPrompt False, the first failure of any severity, hard or soft, writes its text to
    ''' PromptMsg and returns False without dialogs. Obj is typed Object, so every member access on
    ''' it below is late-bound and resolved at run time.
    ''' </summary>
    Function CheckItem(ByVal dw As BasicDataWindow, ByVal CheckLevel As String, ByVal ShowPrompt As Boolean, Optional ByRef PromptMsg As String = Nothing) As Boolean
        Dim Caption As String
        Dim Expression As String
        Dim Prompt As Short
        Dim ExpressionText As String
        Dim i As Integer
        Dim MustVisible As Boolean
        Dim Expression1 As String
        ' Starts as Nothing and grows by one element per soft
        ' ("prompt1"/"prompt2"/"cellprompt1"/"cellprompt2") failure. The order of its elements is
        ' the order in which the questions are asked at the end.
        Dim PromptStructArray() As PromptStruct
        Dim Expression2 As String
        ' Controls are visited in ControlsList order. A hard failure returns immediately, so
        ' warnings already collected from earlier controls are never shown.
        For Each Obj As Object In dw.ControlsList
            ' Select Case True picks the first Case whose TypeOf test holds, dispatching on the
            ' run-time type of the control.
            Select Case True
                ' EasyColor is checked here for validation strings, but the emptiness test further
                ' down has no branch for it. Its must-input rule is therefore evaluated but can
                ' never report an empty value.
                Case TypeOf Obj Is EasyTextBox, TypeOf Obj Is EasyComboBox, TypeOf Obj Is EasyDatePicker, TypeOf Obj Is EasyCheckBox, TypeOf Obj Is EasyRadioButton, TypeOf Obj Is EasyNumericBox, TypeOf Obj Is EasyColor    '下拉框、日期编辑框
                    ' Non-updatable controls and the control bound to the window's primary key
                    ' field are skipped entirely, for both must-input and validation rules.
                    If Obj.DB_Update AndAlso Obj.DB_FieldName <> dw.DBPrimaryKey Then
                        If Obj.DB_MustInputExpress <> "" Then
                            ' Prompt is reset to -1 for each control, so a rule whose tag names
                            ' another check level leaves this control unchecked.
                            Expression = "" : Prompt = -1

                            ' The tag is matched against the lowercased rule text with Like
                            ' wildcards, and the tests are ordered so that "prompt:" cannot match
                            ' "prompt1:". Example: with CheckLevel "1" and rule
                            ' "C1-Prompt1:[Qty]>0", the text lowercases to "c1-prompt1:[qty]>0".
                            ' That fails the "*c1-prompt:*" test and matches "*c1-prompt1:*". Note
                            ' that CheckLevel itself is not lowercased.
                            If LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt:*" Then
                                ' Takes everything after the first colon of the original, not
                                ' lowercased, rule text. In the example above this gives
                                ' "[Qty]>0", which is what ExecuteExpression receives.
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 0
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt1:*" Then
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 1
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt2:*" Then
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 2
                            End If
                            ' The evaluated result is written back into the control's DB_MustInput
                            ' property, so the flag persists on the control after this call. A tag
                            ' with nothing after the colon makes the field unconditionally
                            ' required.
                            If Prompt >= 0 Then
                                If Expression <> "" Then
                                    Obj.DB_MustInput = dw.ExecuteExpression(Expression)
                                Else
                                    Obj.DB_MustInput = True
                                End If
                            End If
                        Else
                            ' With no must-input rule text, Prompt is -1 and the must-input check
                            ' below is skipped, whatever DB_MustInput already holds.
                            Prompt = -1
                        End If
                        If Prompt >= 0 AndAlso Obj.DB_MustInput Then

                            ' MustVisible means "a required value is missing". It is reset for
                            ' every control so a previous control's result cannot leak into this
                            ' one.
                            MustVisible = False
                            Select Case True
                                Case TypeOf Obj Is EasyTextBox, TypeOf Obj Is EasyComboBox, TypeOf Obj Is EasyDatePicker, TypeOf Obj Is EasyNumericBox
                                    ' A trimmed empty text counts as missing. When DataType is 2,
                                    ' a Value of 0 counts as missing as well.
                                    If Trim(Obj.Text) = "" OrElse (Obj.DataType = 2 AndAlso Obj.Value = 0) Then
                                        MustVisible = True
                                    End If
                                Case TypeOf Obj Is EasyCheckBox
                                    ' An unchecked check box, with Value 0, is treated as a
                                    ' missing required value.
                                    If Obj.Value = 0 Then
                                        MustVisible = True
                                    End If
                                Case TypeOf Obj Is EasyRadioButton
                                    ' A radio button counts as missing only when its Text is
                                    ' Nothing; an empty string is not tested here.
                                    If IsNothing(Obj.Text) Then
                                        MustVisible = True
                                    End If
                            End Select
                            If MustVisible Then
                                ' The caption shown to the user falls back from DB_Descript to
                                ' LabelText to DB_FieldName, taking the first non-empty one.
                                If Obj.DB_Descript = "" Then
                                    If Obj.LabelText <> "" Then
                                        Caption = Obj.LabelText
                                    Else
                                        Caption = Obj.DB_FieldName
                                    End If
                                Else
                                    Caption = Obj.DB_Descript
                                End If
                                ' Silent mode: the message is built from the caption plus the
                                ' localized "cannot be empty" text and handed back through
                                ' PromptMsg.
                                If Not ShowPrompt Then
                                    PromptMsg = Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                                    Return False
                                Else
                                    ' A plain "prompt" tag is a hard failure. It shows an
                                    ' information box (style 64), moves focus to the control when
                                    ' it is visible, and ends the whole check.
                                    If Prompt = 0 Then
                                        MsgBox(Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), 64, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                        If Obj.Visible Then Obj.Focus()
                                        Return False
                                    Else
                                        ' The first soft failure creates a one-element array.
                                        ' Later ones grow it by one with ReDim Preserve so earlier
                                        ' entries are kept.
                                        If PromptStructArray Is Nothing Then
                                            ReDim PromptStructArray(0)
                                        Else
                                            ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                        End If
                                        i = UBound(PromptStructArray)
                                        PromptStructArray(i).PromptText = Caption & "为空，是否忽略？"
                                        ' "prompt1" makes Yes the default button in the final
                                        ' question, and "prompt2" makes No the default. Pressing
                                        ' Enter therefore ignores a prompt1 warning but rejects a
                                        ' prompt2 one.
                                        If Prompt = 1 Then
                                            PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                        Else
                                            PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                        End If
                                        ' The control is stored with the question so focus can be
                                        ' moved to it if the user chooses to ignore the warning.
                                        PromptStructArray(i).Obj = Obj
                                    End If
                                End If
                            End If
                        End If
                        ' Combo boxes skip validation-string checks; only their must-input rule
                        ' applies.
                        If Not TypeOf Obj Is EasyComboBox Then
                            ' A validation rule is considered only when both the expression and
                            ' its message are set. Prompt is reused and reset here, independent of
                            ' the must-input result above.
                            If Obj.DB_ValidationString <> "" AndAlso Obj.DB_ValidationMessage <> "" Then
                                Expression1 = "" : Prompt = -1
                                If LCase(Obj.DB_ValidationString) Like "*c" & CheckLevel & "-prompt:*" Then
                                    Expression1 = Mid(Obj.DB_ValidationString, InStr(Obj.DB_ValidationString, ":") + 1)
                                    Prompt = 0
                                ElseIf LCase(Obj.DB_ValidationString) Like "*c" & CheckLevel & "-prompt1:*" Then
                                    Expression1 = Mid(Obj.DB_ValidationString, InStr(Obj.DB_ValidationString, ":") + 1)
                                    Prompt = 1
                                ElseIf LCase(Obj.DB_ValidationString) Like "*c" & CheckLevel & "-prompt2:*" Then
                                    Expression1 = Mid(Obj.DB_ValidationString, InStr(Obj.DB_ValidationString, ":") + 1)
                                    Prompt = 2
                                End If
                                ' A validation rule fails when its expression evaluates to False,
                                ' the opposite sense of a must-input rule. A tag with nothing
                                ' after the colon is ignored rather than treated as a failure.
                                If Prompt >= 0 AndAlso Expression1 <> "" AndAlso Not dw.ExecuteExpression(Expression1) Then
                                    If Not ShowPrompt Then
                                        PromptMsg = Obj.DB_ValidationMessage
                                        Return False
                                    Else
                                        If Prompt = 0 Then
                                            ' Hard validation failures show the configured message
                                            ' as an exclamation box. Unlike the must-input case,
                                            ' focus is not moved to the control.
                                            MsgBox(Obj.DB_ValidationMessage, MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                            Return False
                                        Else
                                            If PromptStructArray Is Nothing Then
                                                ReDim PromptStructArray(0)
                                            Else
                                                ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                            End If
                                            i = UBound(PromptStructArray)
                                            ' The configured validation message is followed by
                                            ' "是否忽略？" to form the Yes/No question shown after the
                                            ' scan.
                                            PromptStructArray(i).PromptText = Obj.DB_ValidationMessage & "是否忽略？"
                                            If Prompt = 1 Then
                                                PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                            Else
                                                PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                            End If
                                            PromptStructArray(i).Obj = Obj
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Image controls are checked only when bound to a field and updatable, and they
                ' carry a must-input rule but no validation rule.
                Case TypeOf Obj Is EasyImage
                    If Obj.DB_FieldName <> "" AndAlso Obj.DB_Update Then
                        If Obj.DB_MustInputExpress <> "" Then
                            Expression = "" : Prompt = -1
                            ' Same tag parsing as for editable controls, with the result again
                            ' stored in DB_MustInput.
                            If LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt:*" Then
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 0
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt1:*" Then
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 1
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt2:*" Then
                                Expression = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 2
                            End If
                            If Prompt >= 0 Then
                                If Expression <> "" Then
                                    Obj.DB_MustInput = dw.ExecuteExpression(Expression)
                                Else
                                    Obj.DB_MustInput = True
                                End If
                            End If
                        Else
                            Prompt = -1
                        End If
                        ' An image is missing when its Image property is Nothing.
                        If Prompt >= 0 AndAlso Obj.DB_MustInput AndAlso Obj.Image Is Nothing Then
                            If Obj.DB_Descript = "" Then
                                ' For images, the caption falls back to DB_AlternateText instead
                                ' of LabelText.
                                If Obj.DB_AlternateText <> "" Then
                                    Caption = Obj.DB_AlternateText
                                Else
                                    Caption = Obj.DB_FieldName
                                End If
                            Else
                                Caption = Obj.DB_Descript
                            End If
                            If Not ShowPrompt Then
                                PromptMsg = Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                                Return False
                            Else
                                ' A hard image failure shows the box and returns, but does not try
                                ' to focus the control.
                                If Prompt = 0 Then
                                    MsgBox(Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), 64, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    Return False
                                Else
                                    If PromptStructArray Is Nothing Then
                                        ReDim PromptStructArray(0)
                                    Else
                                        ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                    End If
                                    i = UBound(PromptStructArray)
                                    PromptStructArray(i).PromptText = Caption & "为空，是否忽略？"
                                    If Prompt = 1 Then
                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                    Else
                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                    End If
                                    PromptStructArray(i).obj = Obj
                                End If
                            End If
                        End If
                    End If
                ' Document controls need only DB_Update to be checked. There is no field-name or
                ' primary-key exclusion here.
                Case TypeOf Obj Is EasyDocument
                    If Obj.DB_Update Then
                        If Obj.DB_MustInputExpress <> "" Then
                            ' Expression2 holds the document's rule expression; parsing follows
                            ' the same tag order as above.
                            Expression2 = "" : Prompt = -1
                            If LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt:*" Then
                                Expression2 = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 0
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt1:*" Then
                                Expression2 = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 1
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt2:*" Then
                                Expression2 = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 2
                            End If
                            If Prompt >= 0 Then
                                If Expression2 <> "" Then
                                    Obj.DB_MustInput = dw.ExecuteExpression(Expression2)
                                Else
                                    Obj.DB_MustInput = True
                                End If
                            End If
                        Else
                            Prompt = -1
                        End If
                        ' A document counts as missing when its Value is Nothing.
                        If Prompt >= 0 AndAlso Obj.DB_MustInput AndAlso Obj.Value Is Nothing Then
                            If Obj.DB_Descript = "" Then
                                If Obj.LabelText <> "" Then
                                    Caption = Obj.LabelText
                                Else
                                    Caption = Obj.DB_FieldName
                                End If
                            Else
                                Caption = Obj.DB_Descript
                            End If
                            If Not ShowPrompt Then
                                PromptMsg = Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                                Return False
                            Else
                                If Prompt = 0 Then
                                    MsgBox(Caption & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), 64, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    Return False
                                Else
                                    If PromptStructArray Is Nothing Then
                                        ReDim PromptStructArray(0)
                                    Else
                                        ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                    End If
                                    i = UBound(PromptStructArray)
                                    PromptStructArray(i).PromptText = Caption & "为空，是否忽略？"
                                    If Prompt = 1 Then
                                        PromptStructArray(i).defaultbutton = MessageBoxDefaultButton.Button1
                                    Else
                                        PromptStructArray(i).defaultbutton = MessageBoxDefaultButton.Button2
                                    End If
                                    PromptStructArray(i).obj = Obj
                                End If
                            End If
                        End If

                    End If
                ' Grids are checked only when they allow updates and name a table to update.
                Case TypeOf Obj Is EasyGrid
                    If Obj.AllowUpdate AndAlso Obj.UpdateTableName <> "" Then
                        If Obj.DB_MustInputExpress <> "" Then
                            ' The grid-level rule decides whether the grid may have zero rows.
                            ExpressionText = "" : Prompt = -1
                            If LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt:*" Then
                                ExpressionText = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 0
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt1:*" Then
                                ExpressionText = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 1
                            ElseIf LCase(Obj.DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt2:*" Then
                                ExpressionText = Mid(Obj.DB_MustInputExpress, InStr(Obj.DB_MustInputExpress, ":") + 1)
                                Prompt = 2
                            End If
                            If Prompt >= 0 Then
                                If ExpressionText <> "" Then
                                    ' For grids the result is stored inverted in DB_AllowEmpty. A
                                    ' true expression, or an empty expression, means the grid must
                                    ' contain at least one row.
                                    Obj.DB_AllowEmpty = Not dw.ExecuteExpression(ExpressionText)
                                Else
                                    Obj.DB_AllowEmpty = False
                                End If
                            End If
                        Else
                            Prompt = -1
                        End If
                        ' The grid-level failure is simply "no rows at all". Individual cells are
                        ' checked afterwards by the column loop.
                        If Prompt >= 0 AndAlso Not Obj.DB_AllowEmpty AndAlso Obj.Rows.Count = 0 Then
                            If Not ShowPrompt Then
                                ' When DB_Descript is set, the grid's name is prefixed in square
                                ' brackets, as in "[Details]" followed by the localized "must have
                                ' one row" text.
                                PromptMsg = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt7", "必须具有一条表格行数据！")
                                Return False
                            Else
                                If Prompt = 0 Then
                                    MsgBox(IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt7", "必须具有一条表格行数据！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    Return False
                                Else
                                    If PromptStructArray Is Nothing Then
                                        ReDim PromptStructArray(0)
                                    Else
                                        ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                    End If
                                    i = UBound(PromptStructArray)
                                    ' The question text reuses the bracketed grid name, so an
                                    ' unnamed grid yields just "为空，是否忽略？".
                                    PromptStructArray(i).PromptText = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "为空，是否忽略？"
                                    If Prompt = 1 Then
                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                    Else
                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                    End If
                                    PromptStructArray(i).obj = Obj
                                End If
                            End If
                        End If
                        ' Every column is examined even when the grid-level check has already
                        ' queued a warning. Only a hard failure or silent mode stops the loop
                        ' early.
                        For j As Integer = 0 To Obj.Cols.Count - 1
                            ' Column caption used in messages: DB_Descript if set, otherwise the
                            ' header Caption.
                            If Obj.Cols(j).DB_Descript = "" Then
                                Caption = Obj.Cols(j).Caption
                            Else
                                Caption = Obj.Cols(j).DB_Descript
                            End If
                            If Obj.Cols(j).DB_MustInputExpress <> "" Then
                                ' Expression and Prompt are reset per column so one column's tag
                                ' cannot apply to the next.
                                Expression = "" : Prompt = -1
                                If LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt:*" Then
                                    Expression = Mid(Obj.Cols(j).DB_MustInputExpress, InStr(Obj.Cols(j).DB_MustInputExpress, ":") + 1)
                                    Prompt = 0
                                ElseIf LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt1:*" Then
                                    Expression = Mid(Obj.Cols(j).DB_MustInputExpress, InStr(Obj.Cols(j).DB_MustInputExpress, ":") + 1)
                                    Prompt = 1
                                ElseIf LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-prompt2:*" Then
                                    Expression = Mid(Obj.Cols(j).DB_MustInputExpress, InStr(Obj.Cols(j).DB_MustInputExpress, ":") + 1)
                                    Prompt = 2
                                ElseIf LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-cell:*" OrElse LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-cellprompt:*" Then
                                    Expression = ""
                                    Prompt = 3
                                ElseIf LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-cellprompt1:*" Then
                                    Expression = ""
                                    Prompt = 4
                                ElseIf LCase(Obj.Cols(j).DB_MustInputExpress) Like "*c" & CheckLevel & "-cellprompt2:*" Then
                                    Expression = ""
                                    Prompt = 5
                                End If
                                ' For the cell forms Expression stays empty, so MustInput becomes
                                ' True and every row enters the per-row test below. Whether an
                                ' empty cell really counts is decided there.
                                If Prompt >= 0 Then
                                    If Expression <> "" Then
                                        Obj.Cols(j).MustInput = dw.ExecuteExpression(Expression)
                                    Else
                                        Obj.Cols(j).MustInput = True
                                    End If

                                End If
                            Else
                                Prompt = -1
                            End If
                            If (Prompt >= 0) AndAlso (Obj.Cols(j).MustInput) Then
                                ' The column bound to the window's primary key is never checked
                                ' for empty cells.
                                If Obj.Cols(j).FieldName <> dw.DBPrimaryKey Then
                                    For k As Integer = 0 To Obj.Rows.Count - 1
                                        ' A cell is empty when its value is DBNull or its
                                        ' displayed text trims to "". For columns whose FieldType
                                        ' is Document or higher, a value of Nothing also counts as
                                        ' empty.
                                        If IsDBNull(Obj.Item(k, j)) OrElse Trim(Obj.ItemDisplay(k, j)) = "" OrElse (Obj.Cols(j).FieldType >= EasyGrid.Column.FieldTypeEnum.Document AndAlso Obj.Item(k, j) Is Nothing) Then
                                            If Not ShowPrompt Then
                                                ' Rows are reported 1-based: k = 0 gives "第1行". Exit
                                                ' Function leaves the Boolean result at its default,
                                                ' so the function returns False with PromptMsg set.
                                                PromptMsg = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]不可空！"
                                                Exit Function
                                            Else
                                                If Prompt = 0 Then
                                                    ' Hard column failures use an exclamation box (style
                                                    ' 48) and do not move focus.
                                                    MsgBox(IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]不可空！", 48, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                    Return False
                                                Else
                                                    ' Prompts 1 and 2 queue one question per empty cell,
                                                    ' so a column with three empty rows adds three
                                                    ' entries.
                                                    If Prompt <= 2 Then
                                                        If PromptStructArray Is Nothing Then
                                                            ReDim PromptStructArray(0)
                                                        Else
                                                            ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                                        End If
                                                        i = UBound(PromptStructArray)
                                                        PromptStructArray(i).PromptText = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]" & "为空，是否忽略？"
                                                        If Prompt = 1 Then
                                                            PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                                        Else
                                                            PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                                        End If
                                                        PromptStructArray(i).obj = Obj
                                                    Else
                                                        ' For the cell forms, the text after the first colon
                                                        ' is evaluated for row k. Only when it is True is
                                                        ' the empty cell reported; otherwise that empty cell
                                                        ' is accepted.
                                                        ExpressionText = Mid(Obj.Cols(j).DB_MustInputExpress, InStr(Obj.Cols(j).DB_MustInputExpress, ":") + 1)
                                                        If Obj.GetExpressionValue(ExpressionText, k) Then
                                                            If Not ShowPrompt Then
                                                                PromptMsg = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]不可空！"
                                                                Exit Function
                                                            Else
                                                                ' "-cell:" and "-cellprompt:" are hard failures.
                                                                ' Exit Function returns False after the message.
                                                                If Prompt = 3 Then
                                                                    MsgBox(IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]不可空！", 48, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                                    Exit Function
                                                                Else
                                                                    If PromptStructArray Is Nothing Then
                                                                        ReDim PromptStructArray(0)
                                                                    Else
                                                                        ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                                                    End If
                                                                    i = UBound(PromptStructArray)
                                                                    PromptStructArray(i).PromptText = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "]" & "为空，是否忽略？"
                                                                    ' Here the mapping is written the other way round:
                                                                    ' "cellprompt2" (5) defaults to No and "cellprompt1"
                                                                    ' (4) defaults to Yes.
                                                                    If Prompt = 5 Then
                                                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                                                    Else
                                                                        PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                                                    End If
                                                                    PromptStructArray(i).obj = Obj
                                                                End If
                                                            End If
                                                        End If
                                                        ' After an empty cell is handled by a cell form, the
                                                        ' column's MustInput flag is cleared. A later call
                                                        ' that matches a tag sets it True again at the
                                                        ' must-input step above.
                                                        Obj.Cols(j).MustInput = False
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Column validation requires both an expression and a message. Columns
                            ' edited through a combo box are skipped, as with stand-alone combo
                            ' boxes.
                            If Obj.Cols(j).ValidationExpression <> "" Then
                                If Obj.Cols(j).ValidationMessage <> "" Then
                                    If Not TypeOf Obj.Cols(j).Editor Is EasyComboBox Then
                                        ExpressionText = "" : Prompt = -1
                                        If LCase(Obj.Cols(j).ValidationExpression) Like "*c" & CheckLevel & "-prompt:*" Then
                                            ExpressionText = Mid(Obj.Cols(j).ValidationExpression, InStr(Obj.Cols(j).ValidationExpression, ":") + 1)
                                            Prompt = 0
                                        ElseIf LCase(Obj.Cols(j).ValidationExpression) Like "*c" & CheckLevel & "-prompt1:*" Then
                                            ExpressionText = Mid(Obj.Cols(j).ValidationExpression, InStr(Obj.Cols(j).ValidationExpression, ":") + 1)
                                            Prompt = 1
                                        ElseIf LCase(Obj.Cols(j).ValidationExpression) Like "*c" & CheckLevel & "-prompt2:*" Then
                                            ExpressionText = Mid(Obj.Cols(j).ValidationExpression, InStr(Obj.Cols(j).ValidationExpression, ":") + 1)
                                            Prompt = 2
                                        End If
                                        ' Each row is evaluated separately with the grid's
                                        ' GetExpressionValue. A row fails when the expression is
                                        ' False for it.
                                        If Prompt >= 0 AndAlso ExpressionText <> "" Then
                                            For k As Integer = 0 To Obj.Rows.Count - 1
                                                If Not CType(Obj, EasyGrid).GetExpressionValue(ExpressionText, k) Then
                                                    If Not ShowPrompt Then
                                                        ' The message combines the bracketed grid name, the
                                                        ' 1-based row number, the column caption and the
                                                        ' configured message, in that order.
                                                        PromptMsg = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "] " & Obj.Cols(j).ValidationMessage
                                                        Exit Function
                                                    Else
                                                        If Prompt = 0 Then
                                                            MsgBox(IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "] " & Obj.Cols(j).ValidationMessage, 48, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                            Exit Function
                                                        Else
                                                            ' Soft column-validation failures queue one question
                                                            ' per failing row, each ending with " 是否忽略？".
                                                            If PromptStructArray Is Nothing Then
                                                                ReDim PromptStructArray(0)
                                                            Else
                                                                ReDim Preserve PromptStructArray(UBound(PromptStructArray) + 1)
                                                            End If
                                                            i = UBound(PromptStructArray)
                                                            PromptStructArray(i).PromptText = IIf(Obj.DB_Descript <> "", "[" & Obj.DB_Descript & "]", "") & "第" & k + 1 & "行[" & Caption & "] " & Obj.Cols(j).ValidationMessage & " 是否忽略？"
                                                            If Prompt = 1 Then
                                                                PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button1
                                                            Else
                                                                PromptStructArray(i).DefaultButton = MessageBoxDefaultButton.Button2
                                                            End If
                                                            PromptStructArray(i).obj = Obj
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                            End If

                        Next

                    End If
            End Select
        Next
        ' Questions are asked only after every control has been scanned without a hard failure.
        If Not PromptStructArray Is Nothing Then
            ' When BatchProcessing is set, any queued warning fails the check outright instead of
            ' opening dialogs.
            If BatchProcessing Then Return False
            For i = 0 To PromptStructArray.Length - 1
                ' Each question combines Yes/No buttons, the question icon and the stored default
                ' button. Answering Yes ignores that warning and focuses its control if visible.
                If MsgBox(PromptStructArray(i).PromptText, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or PromptStructArray(i).DefaultButton, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    If PromptStructArray(i).Obj.Visible Then PromptStructArray(i).Obj.Focus()
                Else
                    ' Answering No to any question fails the check, and the remaining questions
                    ' are not asked.
                    Return False
                End If
            Next
        End If

        ' Reached when no rule failed, or when every collected warning was accepted with Yes.
        Return True
    End Function


End Module
