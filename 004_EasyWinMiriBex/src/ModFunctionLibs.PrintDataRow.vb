' Fills the controls of a print DataWindow from one DataRow, then overwrites some of them with
' computed expression values. Text-like controls take the field value, image controls load from
' stored bytes or from a server path, and barcodes take the field text. A second pass then
' evaluates each DB_Expression, and SetPrintVisible is called last. Because expressions run after
' binding, an expression result replaces any column value on the same control.
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyGrid

Partial Module ModFunctionLibs


#Region "连接单据窗体控件和DataRow值相关"

    ''' <summary>
    ''' 设置打印单据的实际值
    ''' </summary>
    ''' <param name="drSrc">数据行</param>
    Public Sub SetPrintDataForDataRow(ByVal drSrc As DataRow, ByVal dw As DataWindow)
        ' ctl is declared As Object, so members such as DB_FieldName, Value and Image are
        ' late-bound and resolved at run time.
        Dim ctl As Object
        Dim ms As System.IO.MemoryStream
        For Each ctl In dw.ControlsX
            If TypeOf ctl Is EasyTextBox Or TypeOf ctl Is EasyCheckBox Or TypeOf ctl Is EasyRadioButton Then '文本类控件
                If ctl.DB_FieldName <> "" Then
                    ' A control whose field is not a column of the row's table is skipped and
                    ' keeps its current value.
                    If drSrc.Table.Columns.IndexOf(ctl.DB_FieldName) >= 0 Then
                        ctl.Value = EasyFC.IsNull(drSrc.Item(ctl.DB_FieldName), "", "", False)
                    End If
                End If
            ElseIf TypeOf ctl Is EasyImage Then
                If ctl.DB_FieldName <> "" Then
                    If drSrc.Table.Columns.IndexOf(ctl.DB_FieldName) >= 0 Then
                        ' A store type of 0 means the column holds image bytes; any other value
                        ' treats the column as a file name on the image server.
                        If ctl.DB_StoreType = 0 Then '二进制数据流存储
                            If Not IsDBNull(drSrc.Item(ctl.DB_FieldName)) Then
                                ' An empty byte array clears the image instead of being passed to
                                ' Image.FromStream.
                                If drSrc.Item(ctl.DB_FieldName).Length > 0 Then
                                    ms = New System.IO.MemoryStream(CType(drSrc.Item(ctl.DB_FieldName), Byte()))
                                    ctl.Image = Image.FromStream(ms)
                                    ms = Nothing
                                Else
                                    ctl.image = Nothing
                                End If
                            Else
                                ctl.image = Nothing
                            End If
                        Else '路径存储
                            If EasyFC.IsNull(drSrc.Item(ctl.DB_FieldName), "", "", False) <> "" Then
                                ' The URL joins the image server base, the "|"-separated segment
                                ' of DB_ServerStorePath that GetSubString returns for index 1, and
                                ' the field value, with "/" between each part.
                                ctl.ImageLocation = EasyFC.ImageLoadServer(CnnMain) + "/" + EasyFC.GetSubString(ctl.DB_ServerStorePath, "|", 1) + "/" & drSrc.Item(ctl.DB_FieldName)
                            Else
                                ctl.ImageLocation = ""
                                ctl.Image = Nothing
                            End If
                        End If
                    End If
                End If
                ' This runs even when the field is empty or missing, so a path-stored image with
                ' an ImageLocation already set is still loaded.
                If ctl.DB_StoreType = 1 Then '加载图片
                    If ctl.ImageLocation <> "" Then
                        ctl.Load()
                    End If
                End If
            ElseIf TypeOf ctl Is BarCode Or TypeOf ctl Is BarCode2 Then
                If ctl.DB_FieldName <> "" Then
                    If drSrc.Table.Columns.IndexOf(ctl.DB_FieldName) >= 0 Then
                        ' A null barcode field leaves the previous Text in place.
                        If Not IsDBNull(drSrc.Item(ctl.DB_FieldName)) Then
                            ctl.Text = drSrc.Item(ctl.DB_FieldName)
                        End If
                    End If
                End If
            End If
        Next

        '设置表达式
        For Each ctl In dw.ControlsX
            ' EasyImage is not in this list, so image controls never receive expression values.
            If TypeOf ctl Is EasyTextBox Or TypeOf ctl Is EasyCheckBox Or TypeOf ctl Is EasyRadioButton Or TypeOf ctl Is BarCode Or TypeOf ctl Is BarCode2 Then '文本类控件
                If ctl.DB_Expression <> "" Then
                    SetPrintExpressValue(dw, ctl)
                End If
            End If
        Next

        SetPrintVisible(dw)
    End Sub

    Private Sub SetPrintExpressValue(ByVal dw As DataWindow, ByVal obj As Object)
        Dim ex As Exception
        ' Expressions are matched after trimming and lower-casing, so "@Date " and "@date" behave
        ' the same.
        Select Case LCase(Trim(obj.DB_Expression))
            Case "@loginusername"
                obj.Value = EasyUser.GetLoginUserRealName()
            Case "@loginuserid"
                obj.Value = UserID
            Case "@templateid"
                obj.Value = dw.TemplateID
            Case "@date"
                ' Each case queries the server date again rather than reading the local clock.
                obj.Value = EasyUser.GetServerDate.ToShortDateString() '取服务器时间
            Case "@year"
                obj.Value = EasyUser.GetServerDate.Year
            Case "@month"
                obj.Value = EasyUser.GetServerDate.Month
            Case "@day"
                obj.Value = EasyUser.GetServerDate.Day
            Case "@periodstart"
                ' The period cases pass -1 to the EasyWhere helpers, while the month cases pass 0,
                ' both with the current server year and month.
                obj.Value = EasyWhere.GetPeriodStartDate(EasyUser.GetServerDate.Year, EasyUser.GetServerDate.Month, -1)
            Case "@periodend"
                obj.Value = EasyWhere.GetPeriodEndDate(EasyUser.GetServerDate.Year, EasyUser.GetServerDate.Month, -1)
            Case "@monthstart"
                obj.Value = EasyWhere.GetPeriodStartDate(EasyUser.GetServerDate.Year, EasyUser.GetServerDate.Month, 0)
            Case "@monthend"
                obj.Value = EasyWhere.GetPeriodEndDate(EasyUser.GetServerDate.Year, EasyUser.GetServerDate.Month, 0)
            Case "@clientname"
                obj.Value = EasyUser.ClientName
            Case "@clientshortname"
                obj.Value = EasyUser.ClientShortName
            Case Else
                ' The "@sql:" prefix is checked case-insensitively; Mid from position 6 keeps the
                ' rest, so "@SQL:select 1" runs "select 1" on CnnAccount.
                If LCase(Strings.Left(Trim(obj.DB_Expression), 5)) = "@sql:" Then
                    '输入SQL表达式
                    Try
                        obj.Value = CnnAccount.GetSingleValue(Mid(Trim(obj.DB_Expression), 6))
                    Catch ex
                        ' On failure a message box is shown, obj.Value is left unchanged, and the
                        ' caller's loop continues.
                        MsgBox("无效的表达式。错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End Try
                Else
                    ' The untrimmed expression is passed on as it stands.
                    obj.Value = GetBaseItemExpressionValue(dw, obj.DB_Expression) '输入基本表达式
                End If
        End Select
    End Sub

#End Region

End Module
