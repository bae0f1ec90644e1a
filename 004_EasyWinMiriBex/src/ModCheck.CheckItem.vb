' Checks the bound controls and grid columns of a DataWindow before they are saved, at the level
' given by CheckLevel, using tag strings stored on each control or column. The loop walks
' dw.ControlsX once and, for each control, reads its must-input string and its validation string.
' It uses only the tag that matches this level and then decides whether that control has failed. A
' failure ends in one of three ways: returning False with PromptMsg filled when ShowPrompt is
' False, an immediate message box for type 0 tags, or a yes/no question that is queued and asked
' after the loop. The scan rewrites DB_MustInput, DB_AllowEmpty and column MustInput from
' conditions evaluated against dw's current values, so the outcome reflects the data at the moment
' of the call.
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports System.Windows.Forms

Partial Module ModCheck


    '检查项目的有效性
    '传入：
    'CheckLevel---检查的级别，1-表头，2-表体
    'ShowPrompt---是否要提示，如需提示，无效时返回False，PromptMsg为提示信息；否则，返回值为是否有效，PromptMsg的数值不是有效的
    'PromptMsg---如果不提示，且无效，返回错误信息，否则不检查有效性
    '返回：
    '如果ShowPrompt是真，返回值表示有效性，结果应该是返回值，显示时，窗口会跳到无效的项目上；
    '如果ShowPrompt是假，返回时表示产生逻辑判断，实际效果，如果返回值是False，无效，PromptMsg的值是要显示的错误信息，
    '                   否则，返回真，则应该是返回值，显示时，窗口会跳到无效的项目上。
    Public Function CheckItem(ByVal dw As DataWindow, ByVal CheckLevel As Short, _
            ByVal ShowPrompt As Boolean, Optional ByRef PromptMsg As String = Nothing) As Boolean
        ' Holds the name used in messages: the description first, then the label or alternate
        ' text, then the field name or column caption.
        Dim as1 As String
        ' Set True when the checked value is empty, so True marks a failure here, not a pass.
        Dim Valid As Boolean
        ' Prompt stays Nothing until the first deferred failure and then grows by one element per
        ' failure. PromptExp holds the condition from a must-input tag, and tmpExp holds the
        ' condition from a validation tag.
        Dim Prompt() As PromptStruct, PromptExp As String, tmpExp As String
        ' Tag codes: -1 means no tag for this level, 0 stops at once, and 1 and 2 defer a yes/no
        ' question with the first or second button as the default. Grid columns add 3, 4 and 5 for
        ' conditions checked on each row.
        Dim asInputType As Short
        Dim tmpColSeq As Integer
        ' Serves as the grid row index during the scan and as the index into Prompt at the end.
        Dim lIL As Integer
        ' Declared as Object, so every member call below is late-bound and resolved by name at run
        ' time.
        Dim vObject As Object

        ' Controls are visited in ControlsX order, which decides which failure is reported first
        ' and the order of the queued questions.
        For Each vObject In dw.ControlsX
            ' EasyColor enters this branch, but none of the emptiness tests below matches it, so
            ' it can fail only through its validation string.
            If TypeOf vObject Is Easy.Win.Input.EasyTextBox OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyComboBox OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyDatePicker OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyCheckBox OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyRadioButton OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyNumericBox OrElse _
                    TypeOf vObject Is Easy.Win.Input.EasyColor Then
                ' Controls that are not updated and the control bound to dw.DBPrimaryKey skip the
                ' must-input check. The validation-string check below still runs for them because
                ' it sits outside this If.
                If vObject.DB_Update AndAlso vObject.DB_FieldName <> dw.DBPrimaryKey Then
                    If vObject.DB_MustInputExpress <> "" Then
                        PromptExp = ""
                        ' LCase makes the match case-insensitive, and the leading "*" lets the tag
                        ' appear anywhere in the string. Example with CheckLevel 2:
                        ' "C2-Prompt1:expr" becomes "c2-prompt1:expr", which fails "*c2-prompt:*"
                        ' because "1" follows "prompt", matches the next pattern, and gives type 1
                        ' with PromptExp "expr".
                        If LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                            ' Takes everything after the first colon in the whole string; if
                            ' nothing follows the colon, PromptExp is "".
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 0
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 1
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 2
                        Else
                            asInputType = -1
                        End If

                        ' When a tag matches, the stored DB_MustInput is overwritten. When no tag
                        ' matches this level, the stored flag is kept but ignored, because the
                        ' test below also requires asInputType >= 0.
                        If asInputType >= 0 Then
                            If PromptExp <> "" Then
                                ' A True result from evaluating the condition against dw makes the
                                ' field required for this check.
                                vObject.DB_MustInput = GetBaseItemExpressionValue(dw, PromptExp)
                            Else
                                ' A bare tag such as "c1-prompt:" makes the field required with no
                                ' condition.
                                vObject.DB_MustInput = True
                            End If
                        End If
                    Else
                        asInputType = -1
                    End If

                    If asInputType >= 0 AndAlso vObject.DB_MustInput Then
                        ' Reset for each control, since the variable keeps its value from the
                        ' previous control.
                        Valid = False
                        '处理一般文本框的检查,条件：不是空值，如果是数
                        If TypeOf vObject Is Easy.Win.Input.EasyTextBox OrElse TypeOf vObject Is Easy.Win.Input.EasyComboBox OrElse TypeOf vObject Is Easy.Win.Input.EasyDatePicker OrElse TypeOf vObject Is Easy.Win.Input.EasyNumericBox Then
                            ' The Then part is empty on purpose; only the Else marks a failure. A
                            ' field is empty when its trimmed Text is "" or when DataType is 2 and
                            ' Value is 0, so a box showing "0" with DataType 2 fails even though
                            ' its text is not blank.
                            If Trim(vObject.Text) <> "" AndAlso Not (vObject.DataType = 2 AndAlso vObject.Value = 0) Then
                            Else
                                Valid = True
                            End If
                        ElseIf TypeOf vObject Is Easy.Win.Input.EasyCheckBox Then
                            ' A checkbox with Value 0 counts as not filled in.
                            If vObject.Value = 0 Then
                                Valid = True
                            End If
                        ElseIf TypeOf vObject Is Easy.Win.Input.EasyRadioButton Then
                            ' A radio group counts as empty only when Text is Nothing; an empty
                            ' string passes.
                            If IsNothing(vObject.Text) Then
                                Valid = True
                            End If
                        End If
                        If Valid Then
                            ' The name falls back from DB_Descript to LabelText to DB_FieldName.
                            If vObject.DB_Descript = "" Then
                                If vObject.LabelText <> "" Then
                                    as1 = vObject.LabelText
                                Else
                                    as1 = vObject.DB_FieldName
                                End If
                            Else
                                as1 = vObject.DB_Descript
                            End If
                            ' Without ShowPrompt, the first failure ends the scan: nothing is
                            ' shown, PromptMsg carries the text, and any questions already queued
                            ' are dropped.
                            If Not ShowPrompt Then
                                PromptMsg = as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                                Return False
                            Else
                                ' Type 0 reports the failure and stops at once; types 1 and 2 fall
                                ' through to the queue.
                                If asInputType = 0 Then
                                    MsgBox(as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    ' Focus moves only in this branch for simple input controls;
                                    ' the image, document and grid type 0 paths return without
                                    ' focusing.
                                    If vObject.Visible Then vObject.Focus()
                                    Return False

                                Else
                                    ' The record is appended and the scan continues, so one pass
                                    ' can collect several questions.
                                    If Prompt Is Nothing Then
                                        ReDim Prompt(0)
                                    Else
                                        ReDim Preserve Prompt(UBound(Prompt) + 1)
                                    End If

                                    With Prompt(UBound(Prompt))
                                        ' This question text is a fixed Chinese string, not looked
                                        ' up through GetLanguageText like the messages above.
                                        .PromptText = as1 & "为空，是否忽略？"
                                        If asInputType = 1 Then
                                            ' Type 1 makes the first button (Yes, ignore) the
                                            ' default; type 2 makes No the default.
                                            .DefaultButton = MessageBoxDefaultButton.Button1
                                        Else
                                            .DefaultButton = MessageBoxDefaultButton.Button2
                                        End If
                                        .obj = vObject
                                    End With
                                End If


                            End If
                        End If
                    End If

                End If

                ' Combo boxes skip the validation-string check entirely.
                If TypeOf vObject Is Easy.Win.Input.EasyComboBox Then Continue For

                ' The check runs only when both the validation string and the message are set, so
                ' a missing message turns it off even if a tag is present.
                If vObject.DB_ValidationString <> "" AndAlso vObject.DB_ValidationMessage <> "" Then
                    ' Same tag parsing as for must-input, except that a bare tag with nothing
                    ' after the colon leads to no check.
                    If LCase(vObject.DB_ValidationString) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                        asInputType = 0
                        tmpExp = Mid(vObject.DB_ValidationString, InStr(vObject.DB_ValidationString, ":") + 1)
                    ElseIf LCase(vObject.DB_ValidationString) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                        asInputType = 1
                        tmpExp = Mid(vObject.DB_ValidationString, InStr(vObject.DB_ValidationString, ":") + 1)
                    ElseIf LCase(vObject.DB_ValidationString) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                        asInputType = 2
                        tmpExp = Mid(vObject.DB_ValidationString, InStr(vObject.DB_ValidationString, ":") + 1)
                    Else
                        asInputType = -1
                    End If

                    If asInputType >= 0 AndAlso tmpExp <> "" Then
                        ' Validation fails when the condition is False, the opposite of must-input
                        ' conditions, where True makes the field required.
                        If Not GetBaseItemExpressionValue(dw, tmpExp) Then
                            If Not ShowPrompt Then
                                ' The validation message alone becomes PromptMsg, with no field
                                ' name in front of it.
                                PromptMsg = vObject.DB_ValidationMessage
                                Return False
                            Else

                                ' Type 0 validation failures use the Exclamation style and do not
                                ' move focus.
                                If asInputType = 0 Then
                                    MsgBox(vObject.DB_ValidationMessage, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    Return False

                                Else
                                    If Prompt Is Nothing Then
                                        ReDim Prompt(0)
                                    Else
                                        ReDim Preserve Prompt(UBound(Prompt) + 1)
                                    End If

                                    With Prompt(UBound(Prompt))
                                        .PromptText = vObject.DB_ValidationMessage & "是否忽略？"
                                        If asInputType = 1 Then
                                            .DefaultButton = MessageBoxDefaultButton.Button1
                                        Else
                                            .DefaultButton = MessageBoxDefaultButton.Button2
                                        End If
                                        .obj = vObject
                                    End With
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf TypeOf vObject Is Easy.Win.Input.EasyImage Then
                ' Images need a non-empty DB_FieldName as well as DB_Update, and they are not
                ' compared with the primary key.
                If vObject.DB_FieldName <> "" AndAlso vObject.DB_Update Then
                    If vObject.DB_MustInputExpress <> "" Then
                        PromptExp = ""
                        If LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 0
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 1
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 2
                        Else
                            asInputType = -1
                        End If

                        If asInputType >= 0 Then
                            If PromptExp <> "" Then
                                vObject.DB_MustInput = GetBaseItemExpressionValue(dw, PromptExp)
                            Else
                                vObject.DB_MustInput = True
                            End If
                        End If
                    Else
                        asInputType = -1
                    End If

                    ' An image counts as empty when Image is Nothing, and its name falls back to
                    ' DB_AlternateText instead of LabelText.
                    If asInputType >= 0 AndAlso vObject.DB_MustInput AndAlso vObject.Image Is Nothing Then
                        If vObject.DB_Descript = "" Then
                            If vObject.DB_AlternateText <> "" Then
                                as1 = vObject.DB_AlternateText
                            Else
                                as1 = vObject.DB_FieldName
                            End If
                        Else
                            as1 = vObject.DB_Descript
                        End If
                        If Not ShowPrompt Then
                            PromptMsg = as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                            Return False
                        Else
                            If asInputType = 0 Then
                                MsgBox(as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Return False

                            Else
                                If Prompt Is Nothing Then
                                    ReDim Prompt(0)
                                Else
                                    ReDim Preserve Prompt(UBound(Prompt) + 1)
                                End If

                                With Prompt(UBound(Prompt))
                                    .PromptText = as1 & "为空，是否忽略？"
                                    If asInputType = 1 Then
                                        .DefaultButton = MessageBoxDefaultButton.Button1
                                    Else
                                        .DefaultButton = MessageBoxDefaultButton.Button2
                                    End If
                                    .obj = vObject
                                End With
                            End If
                        End If
                    End If

                End If
            ElseIf TypeOf vObject Is Easy.Win.Input.EasyDocument Then
                ' A document needs only DB_Update and counts as empty when Value is Nothing;
                ' images and documents get no validation-string check.
                If vObject.DB_Update Then
                    If vObject.DB_MustInputExpress <> "" Then
                        PromptExp = ""
                        If LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 0
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 1
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 2
                        Else
                            asInputType = -1
                        End If

                        If asInputType >= 0 Then
                            If PromptExp <> "" Then
                                vObject.DB_MustInput = GetBaseItemExpressionValue(dw, PromptExp)
                            Else
                                vObject.DB_MustInput = True
                            End If
                        End If
                    Else
                        asInputType = -1
                    End If

                    If asInputType >= 0 AndAlso vObject.DB_MustInput AndAlso vObject.Value Is Nothing Then
                        If vObject.DB_Descript = "" Then
                            If vObject.LabelText <> "" Then
                                as1 = vObject.LabelText
                            Else
                                as1 = vObject.DB_FieldName
                            End If
                        Else
                            as1 = vObject.DB_Descript
                        End If
                        If Not ShowPrompt Then
                            PromptMsg = as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！")
                            Return False
                        Else
                            If asInputType = 0 Then
                                MsgBox(as1 & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt8", "不能空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Return False

                            Else
                                If Prompt Is Nothing Then
                                    ReDim Prompt(0)
                                Else
                                    ReDim Preserve Prompt(UBound(Prompt) + 1)
                                End If

                                With Prompt(UBound(Prompt))
                                    .PromptText = as1 & "为空，是否忽略？"
                                    If asInputType = 1 Then
                                        .DefaultButton = MessageBoxDefaultButton.Button1
                                    Else
                                        .DefaultButton = MessageBoxDefaultButton.Button2
                                    End If
                                    .obj = vObject
                                End With
                            End If
                        End If
                    End If

                End If
            ElseIf TypeOf vObject Is EasyGrid Then
                ' A grid is checked only when it is updatable and has an UpdateTableName. It is
                ' then checked in two layers: the grid must have rows, and each column is checked
                ' row by row.
                If vObject.AllowUpdate AndAlso vObject.UpdateTableName <> "" Then
                    If vObject.DB_MustInputExpress <> "" Then
                        PromptExp = ""
                        If LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 0
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 1
                        ElseIf LCase(vObject.DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                            PromptExp = Mid(vObject.DB_MustInputExpress, InStr(vObject.DB_MustInputExpress, ":") + 1)
                            asInputType = 2
                        Else
                            asInputType = -1
                        End If

                        If asInputType >= 0 Then
                            If PromptExp <> "" Then
                                ' The grid stores the inverse flag: a True condition sets
                                ' DB_AllowEmpty False, which demands at least one row. A bare tag
                                ' always demands rows.
                                vObject.DB_AllowEmpty = Not GetBaseItemExpressionValue(dw, PromptExp)
                            Else
                                vObject.DB_AllowEmpty = False
                            End If
                        End If
                    Else
                        asInputType = -1
                    End If

                    ' Only a grid with no rows fails here; cell contents are handled in the column
                    ' loop.
                    If asInputType >= 0 AndAlso Not vObject.DB_AllowEmpty AndAlso vObject.Rows.Count = 0 Then
                        If Not ShowPrompt Then
                            ' The grid's description, in brackets, is put in front of the message
                            ' only when it is set. For example, DB_Descript "明细" gives "[明细]"
                            ' followed by the localized text.
                            PromptMsg = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt7", "必须具有一条表格行数据！")
                            Return False
                        Else

                            If asInputType = 0 Then
                                MsgBox(IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt7", "必须具有一条表格行数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Return False

                            Else
                                If Prompt Is Nothing Then
                                    ReDim Prompt(0)
                                Else
                                    ReDim Preserve Prompt(UBound(Prompt) + 1)
                                End If

                                With Prompt(UBound(Prompt))
                                    .PromptText = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "为空，是否忽略？"
                                    If asInputType = 1 Then
                                        .DefaultButton = MessageBoxDefaultButton.Button1
                                    Else
                                        .DefaultButton = MessageBoxDefaultButton.Button2
                                    End If
                                    .obj = vObject
                                End With
                            End If
                        End If
                    End If

                    ' The column label is computed before its tags are read: Caption when
                    ' DB_Descript is empty, otherwise DB_Descript.
                    For tmpColSeq = 0 To vObject.Cols.Count - 1
                        If vObject.Cols(tmpColSeq).DB_Descript = "" Then
                            as1 = vObject.Cols(tmpColSeq).Caption
                        Else
                            as1 = vObject.Cols(tmpColSeq).DB_Descript
                        End If
                        If vObject.Cols(tmpColSeq).DB_MustInputExpress <> "" Then
                            PromptExp = ""
                            ' Columns accept four more tags, checked after the three prompt forms:
                            ' "-cell:", "-cellprompt:", "-cellprompt1:" and "-cellprompt2:". A tag
                            ' such as "c1-cellprompt:" cannot match "*c1-prompt:*", because "cell"
                            ' sits between the dash and "prompt".
                            If LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                                PromptExp = Mid(vObject.Cols(tmpColSeq).DB_MustInputExpress, InStr(vObject.Cols(tmpColSeq).DB_MustInputExpress, ":") + 1)
                                asInputType = 0
                            ElseIf LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                                PromptExp = Mid(vObject.Cols(tmpColSeq).DB_MustInputExpress, InStr(vObject.Cols(tmpColSeq).DB_MustInputExpress, ":") + 1)
                                asInputType = 1
                            ElseIf LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                                PromptExp = Mid(vObject.Cols(tmpColSeq).DB_MustInputExpress, InStr(vObject.Cols(tmpColSeq).DB_MustInputExpress, ":") + 1)
                                asInputType = 2
                            ElseIf LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-cell:*" OrElse _
                                    LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-cellprompt:*" Then
                                ' Cell tags leave PromptExp empty, so MustInput is set True below;
                                ' their condition is read from the string again for each empty
                                ' row.
                                PromptExp = ""
                                asInputType = 3
                            ElseIf LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-cellprompt1:*" Then
                                PromptExp = ""
                                asInputType = 4
                            ElseIf LCase(vObject.Cols(tmpColSeq).DB_MustInputExpress) Like "*c" & CStr(CheckLevel) & "-cellprompt2:*" Then
                                PromptExp = ""
                                asInputType = 5
                            Else
                                asInputType = -1
                            End If

                            If asInputType >= 0 Then
                                If PromptExp <> "" Then
                                    vObject.Cols(tmpColSeq).MustInput = GetBaseItemExpressionValue(dw, PromptExp)
                                Else
                                    vObject.Cols(tmpColSeq).MustInput = True
                                End If
                            End If
                        Else
                            asInputType = -1
                        End If

                        ' The primary key column is exempt; for any other required column, every
                        ' row is scanned.
                        If asInputType >= 0 AndAlso vObject.Cols(tmpColSeq).MustInput AndAlso vObject.Cols(tmpColSeq).FieldName <> dw.DBPrimaryKey Then
                            For lIL = 0 To vObject.Rows.Count - 1
                                ' A cell is empty when it is DBNull, when its display text is
                                ' blank, or, for field types at or beyond Image in the enum, when
                                ' Item is Nothing. Using the display text means a value shown as
                                ' blank counts as empty.
                                If IsDBNull(vObject.Item(lIL, tmpColSeq)) OrElse _
                                        Trim(vObject.ItemDisplay(lIL, tmpColSeq)) = "" OrElse _
                                        (vObject.Cols(tmpColSeq).FieldType >= EasyGrid.Column.FieldTypeEnum.Image AndAlso vObject.Item(lIL, tmpColSeq) Is Nothing) Then

                                    If Not ShowPrompt Then
                                        ' Row numbers are shown from 1, so index 0 appears as
                                        ' "第1行". With ShowPrompt False, cell types 3 to 5 also
                                        ' return here at the first empty cell, without evaluating
                                        ' their row condition.
                                        PromptMsg = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]不可空！"
                                        Return False
                                    Else
                                        If asInputType = 0 Then
                                            MsgBox(IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]不可空！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                            Return False
                                        Else
                                            ' Type 0 has already returned, so this branch is
                                            ' types 1 and 2 only. Types 3 to 5 go to the Else.
                                            If asInputType <= 2 Then
                                                If Prompt Is Nothing Then
                                                    ReDim Prompt(0)
                                                Else
                                                    ReDim Preserve Prompt(UBound(Prompt) + 1)
                                                End If
                                                With Prompt(UBound(Prompt))
                                                    .PromptText = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]为空，是否忽略？"
                                                    If asInputType = 1 Then
                                                        .DefaultButton = MessageBoxDefaultButton.Button1
                                                    Else
                                                        .DefaultButton = MessageBoxDefaultButton.Button2
                                                    End If
                                                    .obj = vObject
                                                End With
                                            Else
                                                ' The row condition is everything after the first
                                                ' colon of the column's must-input string.
                                                PromptExp = Mid(vObject.Cols(tmpColSeq).DB_MustInputExpress, InStr(vObject.Cols(tmpColSeq).DB_MustInputExpress, ":") + 1)

                                                ' This overload evaluates the condition for row lIL
                                                ' of this grid. True makes the empty cell a failure;
                                                ' False lets it pass silently.
                                                If GetBaseItemExpressionValue(dw, CType(vObject, EasyGrid), lIL, PromptExp) Then

                                                    If Not ShowPrompt Then
                                                        PromptMsg = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]不可空！"
                                                        Return False
                                                    ElseIf asInputType = 3 Then
                                                        MsgBox(IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]不可空！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                        Return False
                                                    Else
                                                        If Prompt Is Nothing Then
                                                            ReDim Prompt(0)
                                                        Else
                                                            ReDim Preserve Prompt(UBound(Prompt) + 1)
                                                        End If

                                                        With Prompt(UBound(Prompt))
                                                            .PromptText = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "]为空，是否忽略？"
                                                            ' For cell tags, type 5 makes the second button the
                                                            ' default and type 4 the first.
                                                            If asInputType = 5 Then
                                                                .DefaultButton = MessageBoxDefaultButton.Button2
                                                            Else
                                                                .DefaultButton = MessageBoxDefaultButton.Button1
                                                            End If
                                                            .obj = vObject
                                                        End With
                                                    End If
                                                End If
                                                ' MustInput is cleared after each empty row handled
                                                ' here, whether or not the condition was true. The
                                                ' row loop still continues, because the required
                                                ' test above was evaluated once before the loop, and
                                                ' the tag parse sets the flag True again on the next
                                                ' call.
                                                vObject.Cols(tmpColSeq).MustInput = False
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' A column's validation needs both an expression and a message, and an
                        ' editor that is not a combo box. Only the three prompt tags apply here,
                        ' not the cell variants.
                        If vObject.Cols(tmpColSeq).ValidationExpression <> "" Then
                            If vObject.Cols(tmpColSeq).ValidationMessage <> "" Then
                                If Not TypeOf vObject.Cols(tmpColSeq).Editor Is Easy.Win.Input.EasyComboBox Then
                                    If LCase(vObject.Cols(tmpColSeq).ValidationExpression) Like "*c" & CStr(CheckLevel) & "-prompt:*" Then
                                        tmpExp = Mid(vObject.Cols(tmpColSeq).ValidationExpression, InStr(vObject.Cols(tmpColSeq).ValidationExpression, ":") + 1)
                                        asInputType = 0
                                    ElseIf LCase(vObject.Cols(tmpColSeq).ValidationExpression) Like "*c" & CStr(CheckLevel) & "-prompt1:*" Then
                                        tmpExp = Mid(vObject.Cols(tmpColSeq).ValidationExpression, InStr(vObject.Cols(tmpColSeq).ValidationExpression, ":") + 1)
                                        asInputType = 1
                                    ElseIf LCase(vObject.Cols(tmpColSeq).ValidationExpression) Like "*c" & CStr(CheckLevel) & "-prompt2:*" Then
                                        tmpExp = Mid(vObject.Cols(tmpColSeq).ValidationExpression, InStr(vObject.Cols(tmpColSeq).ValidationExpression, ":") + 1)
                                        asInputType = 2
                                    Else
                                        asInputType = -1
                                    End If

                                    ' tmpExp is assigned only when one of the tags matched, so the
                                    ' guard on asInputType also prevents reusing a condition left
                                    ' over from an earlier column.
                                    If asInputType >= 0 AndAlso tmpExp <> "" Then
                                        '检查序列中的每一行
                                        For lIL = 0 To vObject.Rows.Count - 1
                                            ' The grid's own GetExpressionValue evaluates the
                                            ' expression for each row, and a row fails on False.
                                            ' Each failing row adds its own message or question,
                                            ' so a three-row grid failing on every row with type 1
                                            ' queues three questions.
                                            If Not CType(vObject, EasyGrid).GetExpressionValue(tmpExp, lIL) Then
                                                If Not ShowPrompt Then
                                                    PromptMsg = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "] " & vObject.Cols(tmpColSeq).ValidationMessage
                                                    Return False
                                                Else
                                                    If asInputType = 0 Then
                                                        MsgBox(IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "] " & vObject.Cols(tmpColSeq).ValidationMessage, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                        Return False
                                                    Else

                                                        If Prompt Is Nothing Then
                                                            ReDim Prompt(0)
                                                        Else
                                                            ReDim Preserve Prompt(UBound(Prompt) + 1)
                                                        End If

                                                        With Prompt(UBound(Prompt))
                                                            .PromptText = IIf(vObject.DB_Descript <> "", "[" & vObject.DB_Descript & "]", "") & "第" & lIL + 1 & "行[" & as1 & "] " & vObject.Cols(tmpColSeq).ValidationMessage & " 是否忽略？"
                                                            If asInputType = 1 Then
                                                                .DefaultButton = MessageBoxDefaultButton.Button1
                                                            Else
                                                                .DefaultButton = MessageBoxDefaultButton.Button2
                                                            End If
                                                            .obj = vObject
                                                        End With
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
            End If
        Next
        ' Queued questions are reached only if no immediate failure returned first; a type 0
        ' failure anywhere in the scan means they are never asked.
        If Not Prompt Is Nothing Then
            ' In batch processing, any queued question counts as a failure; no dialog is shown and
            ' PromptMsg is left unchanged.
            If BatchProcessing Then Return False
            ' Questions are asked in the order they were queued, which follows control order, then
            ' column order, then row order.
            For lIL = 0 To Prompt.Length - 1
                With Prompt(lIL)
                    ' DefaultButton is OR'd into the MsgBoxStyle. MessageBoxDefaultButton.Button1
                    ' and Button2 have the same values as MsgBoxStyle.DefaultButton1 and
                    ' DefaultButton2 (0 and 256), so the stored choice selects the default button.
                    If MsgBox(.PromptText, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or .DefaultButton, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                        ' Yes ignores this item and focuses it if it is visible, so after the loop
                        ' focus rests on the last accepted item.
                        If .obj.Visible Then .obj.Focus()
                    Else
                        ' The first No stops the check, and the remaining questions are not shown.
                        Return False
                    End If
                End With
            Next

        End If
        ' True when nothing failed, or when every queued question was answered Yes.
        Return True
    End Function

End Module
