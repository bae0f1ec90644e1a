' Clears the disabled state of bills in bulk and deletes server-stored files bound to a data
' window's controls. UnDisableBill runs a hidden bill manager form through each bill in turn and
' calls the single-bill overload for each one. DelFile walks the window's controls and deletes
' each stored image, document or grid attachment on the main connection.
Partial Module ModFunctionLibs

    ''' <summary>
    ''' Returns how many rows of dt were un-disabled, using the function name itself as the counter.
    ''' An early exit or a denied permission therefore returns 0, and every row must carry an
    ''' FBillID column.
    ''' </summary>
    Public Function UnDisableBill(ByVal TemplateID As String, ByVal dt As DataTable) As Integer
        ' Changes are allowed only when the account connection is the main one.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnDisable", True, Nothing, 0) Then
            Dim _frmsplash As New frmSplash
            _frmsplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
            _frmsplash.Show()
            _frmsplash.Refresh()
            ' Batch mode stays set for the whole loop and is cleared only after the form and
            ' splash are disposed.
            BatchProcessing = True
            Dim _bmf As New BillManagerForm
            _bmf.TemplateID = TemplateID
            _bmf.DataWindow1.LoadTemplate(TemplateID)
            ' The form is never shown, but it gets its commands and load event so that the
            ' per-bill overload finds the same state as in an interactive session.
            SetReadOnly(_bmf.DataWindow1, True)

            LoadCommand(_bmf, TemplateID)
            Dim be As New EventHandler.LoadEventArgs
            be._DataWindow = _bmf.DataWindow1
            be._TemplateID = TemplateID
            IEventHandler._Load(_bmf, be)
            be = Nothing
            For i As Integer = 0 To dt.Rows.Count - 1
                _bmf.DataWindow1.MoveToRecord(dt.Rows(i).Item("FBillID"))
                ' Only successful calls are counted, so 10 rows with 2 failures return 8.
                If UnDisableBill(_bmf, False, True, True, Nothing) Then UnDisableBill += 1
                ' On the third of ten rows the progress text ends with "(3/10)...".
                _frmsplash.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & _bmf.cmdUnDisable.Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & i + 1 & "/" & dt.Rows.Count & ")..."
                _frmsplash.Refresh()
            Next
            _bmf.Dispose()
            _bmf = Nothing
            _frmsplash.Dispose()
            _frmsplash = Nothing
            BatchProcessing = False
        End If
    End Function

    Public Sub DelFile(ByVal dw As DataWindow)
        ' _Control is typed Object, so its members are resolved at run time.
        For Each _Control As Object In dw.ControlsX
            If TypeOf _Control Is Easy.Win.Input.EasyImage Then
                If _Control.DB_StoreType = 1 Then
                    ' ImageLocation may be a full path, so only its file name is appended to the
                    ' server store path.
                    If _Control.DB_Update AndAlso _Control.ImageLocation <> "" Then
                        EasyFC.DeleteServerFile(CnnMain, _Control.DB_ServerStorePath & "/" & System.IO.Path.GetFileName(_Control.ImageLocation))
                    End If
                End If
            ElseIf TypeOf _Control Is Easy.Win.Input.EasyDocument Then
                If _Control.DB_StoreType = 1 Then
                    If _Control.DB_Update AndAlso _Control.Value <> "" Then
                        EasyFC.DeleteServerFile(CnnMain, _Control.DB_ServerStorePath & "/" & _Control.Value)
                    End If
                End If
            ElseIf TypeOf _Control Is EasyGrid Then
                For i As Integer = 0 To _Control.Cols.Count - 1
                    If _Control.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Document Or _Control.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Document Then
                        ' Each non-empty cell in an updatable column names one file under that
                        ' column's DB_TempAttachFilter folder.
                        If _Control.Cols(i).Update AndAlso _Control.Cols(i).DB_EditorType = 1 Then
                            For k As Integer = 0 To _Control.Rows.Count - 1
                                Dim _FileName As String = _Control.Item(k, i)
                                If _FileName <> "" Then
                                    EasyFC.DeleteServerFile(CnnMain, _Control.Cols(i).DB_TempAttachFilter & "/" & _FileName)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Module
