' Relays events from the DataWindow's item editors to the DataWindow's own events, naming each
' editor by its Name or, when that is empty, its DB_FieldName. Key-up, text-change and
' before-value-change are forwarded as they come, and Handled or Cancel is copied back so
' subscribers can block the editor's action. Validating first checks a rule read from the editor's
' DB_ValidationString, may show a message box, and raises BaseItemValidating only if that rule
' does not cancel. Text-change and validating are skipped in Brow mode, and both skip the rule
' handling for EasyComboBox senders.
Imports Easy.Win.Input


Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region " DataWindow事件定义 "

    Public Event BaseItemKeyUp As BaseItemKeyUpEventHandler
#End Region


    ''' <summary>
    ''' Subscribers receive the key, the modifier state and the editor; setting Handled on args
    ''' marks the original key event as handled.
    ''' </summary>
    Friend Sub EasyBaseItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)


        Dim args As New BaseItemKeyEventArgs
        args.KeyCode = e.KeyCode
        args.Control = e.Control
        args.Alt = e.Alt
        args.Shift = e.Shift
        args._Editor = sender
        ' sender is late-bound, and IIf evaluates both branches, so DB_FieldName is read even when
        ' Name is set; every editor wired here must expose it.
        args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        RaiseEvent BaseItemKeyUp(Me, args)
        e.Handled = args.Handled
        args = Nothing

    End Sub

    Friend Sub EasyBaseItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ''---触发该事件时一定要非浏览状态，免得浏览状态频乱触发
        If m_OperateMode <> OperateModeEnum.Brow Then
            If Not TypeOf (sender) Is EasyComboBox Then
                ''---Item改变事件
                ''---去除浏览状态的情况，可以触发该事件，加之要通过控件名称来触发对应事件
                Dim args As New BaseItemEventArgs
                args._Editor = sender
                args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
                RaiseEvent BaseItemTextChanged(Me, args)
                args = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' The flag chooses how a failed rule is reported: 0 blocks with a warning, while 1 and 2 ask
    ''' the user whether to ignore it.
    ''' </summary>
    Friend Sub EasyBaseItem_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        '---Item域控件验证事件
        Dim flag As Short
        ''---Item改变事件上一个事件:开始改变事件
        ''---去除浏览状态的情况，可以触发该事件，加之要通过控件名称来触发对应事件

        If m_OperateMode <> OperateModeEnum.Brow Then
            '---------------------------开始处理默认的规则验证--------------------------------
            If Not TypeOf (sender) Is EasyComboBox Then
                If sender.DB_ValidationString <> "" Then
                    'flag = 0分两种情况:0：输入非法值,且不通过验证,焦点锁定;1：输入非法值，且通过验证，焦点跳至下一按钮
                    '------------0：输入非法值,且不通过验证,焦点锁定------------
                    Dim strMsg As String = ""
                    Dim strPrompt As Boolean = True
                    ' Prefixes are matched case-insensitively, and the expression is everything
                    ' after the first colon; for example "prompt1:Qty>0" yields strMsg "Qty>0"
                    ' with flag 1.
                    If strPrompt = (LCase(Strings.Left(sender.DB_ValidationString, 7)) = "prompt:") OrElse strPrompt = (LCase(sender.DB_ValidationString) Like "*v*-prompt:*") Then
                        strMsg = Mid(sender.DB_ValidationString, InStr(sender.DB_ValidationString, ":") + 1)
                        flag = 0


                    ElseIf strPrompt = (LCase(Strings.Left(sender.DB_ValidationString, 8)) = "prompt1:") OrElse strPrompt = (LCase(sender.DB_ValidationString) Like "*v*-prompt1:*") Then
                        '------------0*：输入非法值,且不通过验证,焦点锁定------------
                        strMsg = Mid(sender.DB_ValidationString, InStr(sender.DB_ValidationString, ":") + 1)
                        flag = 1
                    ElseIf strPrompt = (LCase(Strings.Left(sender.DB_ValidationString, 8)) = "prompt2:") OrElse strPrompt = (LCase(sender.DB_ValidationString) Like "*v*-prompt2:*") Then
                        '------------0*：输入非法值,且通过验证,但有警告信息、需要人为干预，默认为点击'No' 则 取消 操作
                        strMsg = Mid(sender.DB_ValidationString, InStr(sender.DB_ValidationString, ":") + 1)
                        '---允许用户选择是否继续，而不是马上跳回

                        flag = 2
                    ElseIf Not strPrompt = (LCase(sender.DB_ValidationString) Like "*-prompt*:*") Then
                        '------------2*：输入非法值,且不通过验证,焦点锁定------------
                        strMsg = sender.DB_ValidationString
                        ' A string with no "-prompt…:" marker is used whole as the expression with
                        ' flag 0. A string that matches the marker but none of the branches above
                        ' leaves strMsg empty, so no rule is checked.
                        flag = 0
                    End If
                    If flag >= 0 Then
                        ' The rule fails when the expression evaluates false; an empty expression
                        ' skips the check entirely.
                        If strMsg <> "" AndAlso Not GetBaseItemExpressionValue(Me, strMsg) Then
                            If sender.DB_ValidationMessage <> "" Then
                                If flag = 0 Then
                                    MsgBox(sender.DB_ValidationMessage, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    e.Cancel = True
                                    Exit Sub
                                Else
                                    ' Answering Yes lets validation continue to the event below.
                                    ' The default button is Yes for flag 1 and No for flag 2.
                                    If MsgBox(sender.DB_ValidationMessage & "是否忽略？", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle) Or IIf(flag = 1, MessageBoxDefaultButton.Button1, MessageBoxDefaultButton.Button2), EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' With no message configured, a failed rule cancels without any
                                ' prompt.
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            Dim args As New BaseItemValidatingEventArgs
            args._Editor = sender
            args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
            RaiseEvent BaseItemValidating(Me, args)
            ' Reached only when the rule did not cancel; the subscriber's Cancel replaces
            ' e.Cancel, so handlers decide the final outcome.
            e.Cancel = args.Cancel
            args = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs in any mode, unlike the two handlers above; Cancel set by a subscriber is copied to the
    ''' editor's event so it can refuse NewValue.
    ''' </summary>
    Friend Sub EasyBaseItem_BeforeValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.BeforeValueChangedEventArgs)
        Dim args As New BaseItemBeforeValueChangedEventArgs
        args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        args._Editor = sender
        args.NewValue = e.NewValue
        RaiseEvent BaseItemBeforeValueChanged(Me, args)
        e.Cancel = args.Cancel
        args = Nothing
    End Sub

End Class
