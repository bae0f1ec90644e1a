' Loads one record into a DataWindow's bound controls. ReadData fetches the row whose primary key
' equals dw.m_CurDataID, walks dw.ControlsX, and copies each control's DB_FieldName column into
' it, choosing how to assign by the control's runtime type name. Grids are filled in one of three
' ways: by a _GridRetrieve handler, by Retrieve with the current id, or by a source query whose @
' parameters are replaced with values from the loaded row. When no row matches, the id is reset to
' 0 and ClearData empties the window.
Imports System.Data.SqlClient

Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports System.IO

Partial Module ModDW
    ''' <summary>
    ''' IgnoreErr makes a failing control silent and lets the loop go on; isRefresh only matters for
    ''' grids, where it restores the row the user was on. Controls are handled through Object, so
    ''' their members resolve at run time, and a control lacking one throws into the per-control
    ''' Catch.
    ''' </summary>
    Public Sub ReadData(ByVal dw As DataWindow, Optional ByVal IgnoreErr As Boolean = False, Optional ByVal isRefresh As Boolean = False)
        Try
            Dim dr As DataRow
            ' The key is compared as a quoted string literal, with each ' in the id doubled so the
            ' id cannot end the literal. The Where is appended straight after SourceString, which
            ' therefore has to end where a Where clause may follow.
            dr = CnnAccount.GetSingleRow(dw.SourceString & " Where " & dw.UpdateTableName & "." & dw.DBPrimaryKey & "='" & Replace(dw.m_CurDataID & "", "'", "''") & "'")
            If Not dr Is Nothing Then
                Dim ctlO As Object
                For Each ctlO In dw.ControlsX
                    Try
                        ' Dispatch is on the exact class name, so a control whose class is not
                        ' named in a Case, including a subclass with its own name, is left
                        ' untouched.
                        Dim sCtlType As String = ctlO.GetType.Name
                        Select Case sCtlType
                            Case "EasyComboBox"
                                Dim ctlEasyComboBox As EasyComboBox
                                ctlEasyComboBox = ctlO
                                If Trim(ctlEasyComboBox.DB_FieldName) <> "" Then
                                    ' The column list is walked only when text and value come from
                                    ' different fields (compared without case) and the list is not
                                    ' a fixed "list:" one; every other branch just sets the bound
                                    ' value.
                                    If LCase(ctlEasyComboBox.TextField) <> LCase(ctlEasyComboBox.ValueField) Then
                                        If Left(LCase(ctlEasyComboBox.DB_AttachFilter), 5) <> "list:" Then
                                            ' The bound value comes first, so the box shows the
                                            ' record's value (its text from the list) also when no
                                            ' query column brings it.
                                            ctlEasyComboBox.Value(False) = IsNull(dr.Item(ctlEasyComboBox.DB_FieldName), "", "")
                                            For i As Integer = 0 To ctlEasyComboBox.Cols.Count - 1
                                                If ctlEasyComboBox.Cols(i).Query Then
                                                    ' A query column other than the bound field is read
                                                    ' under its Alias when it has one; the bound field
                                                    ' and columns without an alias are read under their
                                                    ' Name, so the main query must expose those names.
                                                    If UCase(Trim(ctlEasyComboBox.Cols(i).Name)) <> UCase(Trim(ctlEasyComboBox.DB_FieldName)) AndAlso Trim(ctlEasyComboBox.Cols(i).Alias) <> "" Then
                                                        ' 使用Filed属性是为了触发通知事件.
                                                        ctlEasyComboBox.Field(i) = dr.Item(ctlEasyComboBox.Cols(i).Alias)
                                                    Else
                                                        ctlEasyComboBox.Field(i) = dr.Item(ctlEasyComboBox.Cols(i).Name)
                                                    End If
                                                End If
                                            Next
                                            ctlEasyComboBox.Refresh()
                                        Else
                                            ctlEasyComboBox.Value(False) = IsNull(dr.Item(ctlEasyComboBox.DB_FieldName), "", "")
                                        End If
                                    Else
                                        ctlEasyComboBox.Value(False) = IsNull(dr.Item(ctlEasyComboBox.DB_FieldName), "", "")
                                    End If
                                End If
                                ctlEasyComboBox = Nothing
                            Case "EasyTextBox", "EasyDatePicker", "EasyRadioButton"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ctlO.Value(False) = IsNull(dr.Item(ctlO.DB_FieldName), "", "")
                                End If
                            Case "EasyCheckBox"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ' A check box gets 1 when the IsNull call yields a true value
                                    ' and 0 otherwise, with False passed for the null case.
                                    ctlO.Value(False) = IIf(IsNull(dr.Item(ctlO.DB_FieldName), False, ""), 1, 0)
                                End If
                            Case "EasyNumericBox"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ctlO.Value(False) = IsNull(dr.Item(ctlO.DB_FieldName), 0, "")
                                End If
                            Case "EasyImage"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ' Store type 0 keeps the image bytes in the column itself; any
                                    ' other type keeps a file name that is resolved against the
                                    ' image server.
                                    If ctlO.DB_StoreType = 0 Then
                                        If Not IsDBNull(dr.Item(ctlO.DB_FieldName)) Then
                                            ctlO.StoreFileData = dr.Item(ctlO.DB_FieldName)
                                            If ctlO.StoreFileData.Length > 0 Then
                                                ' The stream is not disposed here, because
                                                ' Image.FromStream needs its stream to stay open
                                                ' while the Image is in use.
                                                Dim ms As New MemoryStream(CType(ctlO.StoreFileData, Byte()))
                                                ctlO.Image = Image.FromStream(ms)
                                                ms = Nothing
                                            Else
                                                ctlO.StoreFileData = Nothing
                                                ctlO.image = Nothing
                                            End If
                                        Else
                                            ctlO.StoreFileData = Nothing
                                            ctlO.image = Nothing
                                        End If
                                    Else
                                        ctlO.Image = Nothing
                                        If IsNull(dr.Item(ctlO.DB_FieldName), "", "") <> "" Then
                                            ' The location joins the image server prefix, the part
                                            ' of DB_ServerStorePath that GetSubString picks with
                                            ' index 1 from the |-separated list, a /, and the
                                            ' stored name: for prefix S, part P and value F it is
                                            ' S & P & "/" & F.
                                            ctlO.ImageLocation = ImageLoadServer(CnnMain) & GetSubString(ctlO.DB_ServerStorePath, "|", 1) & "/" & dr.Item(ctlO.DB_FieldName)
                                        Else
                                            ctlO.ImageLocation = ""
                                        End If
                                        ctlO.DB_ImageUrl = ctlO.ImageLocation
                                        ctlO.StoreFileData = Nothing
                                    End If
                                End If
                            Case "EasyDocument"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ' Documents follow the same split. Mode 0 assigns the column's
                                    ' raw content, or Nothing for NULL, and other modes assign the
                                    ' value as text. The user file name is read in both modes when
                                    ' its column is set.
                                    If ctlO.DB_StoreType = 0 Then
                                        If Not IsDBNull(dr.Item(ctlO.DB_FieldName)) Then
                                            ctlO.Value(False) = dr.Item(ctlO.DB_FieldName)
                                        Else
                                            ctlO.Value(False) = Nothing
                                        End If
                                        If ctlO.DB_UserFileNameStoreField <> "" Then
                                            ctlO.UserFileName = IsNull(dr.Item(ctlO.DB_UserFileNameStoreField), "", "")
                                        End If
                                    Else
                                        ctlO.Value(False) = IsNull(dr.Item(ctlO.DB_FieldName), "", "")
                                        If ctlO.DB_UserFileNameStoreField <> "" Then
                                            ctlO.UserFileName = IsNull(dr.Item(ctlO.DB_UserFileNameStoreField), "", "")
                                        End If
                                    End If
                                End If
                            Case "EasyGrid"
                                If ctlO.SourceString <> "" Then
                                    ' The row index is saved before reloading so a refresh can
                                    ' scroll back to it.
                                    Dim nRow As Integer = ctlO.Row
                                    Dim eventX As New DataWindow.GridRetrieveEventArgs
                                    eventX._Grid = ctlO
                                    eventX._Name = IIf(ctlO.Name = "", ctlO.UpdateTableName, ctlO.Name)
                                    ' A handler may load the grid itself and set UserRetrieve;
                                    ' only when it does not does the built-in loading below run.
                                    dw._GridRetrieve(eventX)
                                    If Not eventX.UserRetrieve Then
                                        eventX = Nothing
                                        ' 没有使用事件来检索可编辑表格

                                        If ctlO.DB_SourceFilter = "" Then
                                            ctlO.Retrieve(dw.m_CurDataID)
                                        Else
                                            ' 采用记录关联过滤字段
                                            Dim sSql As String
                                            Dim i As Integer, j As Integer, nTail As Integer
                                            Dim KC As Char
                                            Dim sFieldName As String
                                            sSql = ctlO.SourceString
                                            ' Each @name is replaced by that column's value from
                                            ' the loaded row, and a bare @ by the primary key
                                            ' value. The value is inserted with ' doubled but
                                            ' without added quotes, so text parameters must be
                                            ' quoted in the source, as in '@code'.
                                            i = InStr(sSql, "@")
                                            Do While i > 0
                                                For j = i To Len(sSql)
                                                    KC = Mid(sSql, j, 1)
                                                    ' The token ends at the first quote, space, %,
                                                    ' comma, ), =, carriage return, +, -, * or /. The
                                                    ' first character checked is the @ itself, which
                                                    ' never matches. If nothing matches, j ends one past
                                                    ' the string, so the token runs to the end.
                                                    If KC = "'" OrElse KC = " " OrElse KC = "%" OrElse KC = "," OrElse KC = ")" OrElse KC = "=" OrElse KC = vbCr OrElse KC = "+" OrElse KC = "-" OrElse KC = "*" OrElse KC = "/" Then Exit For
                                                Next
                                                j -= 1
                                                ' j now marks the token's last character and nTail
                                                ' counts what follows it. For "k=@id and 1=1"
                                                ' (length 13), i is 3 and the scan stops at the
                                                ' space at 6, so j becomes 5, nTail is 8 and the
                                                ' name is "id". With id 42 the text becomes "k=42
                                                ' and 1=1", and the next search starts at 12 - 8 + 1
                                                ' = 5.
                                                nTail = Len(sSql) - j
                                                If j = i Then
                                                    sFieldName = dw.DBPrimaryKey
                                                    sSql = Left(sSql, i - 1) & Replace(dr(dw.DBPrimaryKey) & "", "'", "''") & Mid(sSql, j + 1)
                                                Else
                                                    sFieldName = Mid(sSql, i + 1, j - i)
                                                    If dr.Table.Columns.IndexOf(sFieldName) >= 0 Then
                                                        sSql = Left(sSql, i - 1) & Replace(dr(sFieldName) & "", "'", "''") & Mid(sSql, j + 1)
                                                    Else
                                                        MsgBox("表格数据源语句需要的参数不在表外项集合中！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                                        ' Exit Sub leaves ReadData at once, so this grid and
                                                        ' every control after it in ControlsX keep their
                                                        ' previous contents.
                                                        Exit Sub
                                                    End If
                                                End If
                                                ' The search restarts after the substituted value in
                                                ' the rewritten string.
                                                i = InStr(Len(sSql) - nTail + 1, sSql, "@")
                                            Loop
                                            ctlO.Fill(sSql)
                                        End If
                                    Else
                                        eventX = Nothing
                                    End If
                                    ' The saved row is restored only on refresh, and only if it
                                    ' still exists; row 5 is kept when at least 6 rows came back.
                                    If isRefresh AndAlso nRow >= 0 AndAlso nRow < ctlO.Rows.Count Then
                                        ctlO.ScrollToRow(nRow)
                                    End If
                                End If
                                ' DB_CopyRow is cleared for every grid, including one without a
                                ' SourceString.
                                ctlO.DB_CopyRow = Nothing
                            Case "EasyColor"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ctlO.Value(False) = IsNull(dr.Item(ctlO.DB_FieldName), ctlO.EmptyColorRGB, "")
                                End If
                            Case "BarCode", "BarCode2"
                                If Trim(ctlO.DB_FieldName) <> "" Then
                                    ctlO.Text = IsNull(dr.Item(ctlO.DB_FieldName), "", "")
                                End If
                        End Select
                    Catch ex As Exception
                        ' With IgnoreErr set, the failing control is skipped and the loop goes on;
                        ' otherwise the message is shown and the remaining controls are not
                        ' filled.
                        If Not IgnoreErr Then
                            MsgBox("程序错误来自过程ReadData，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit For
                        End If
                    End Try
                Next
                dr.Table.Dispose()
                dr = Nothing
            Else
                ' When no row matches the id, the current id is reset to 0 before the controls are
                ' cleared.
                dw.m_CurDataID = 0
                ClearData(dw)
            End If

        Catch ex As Exception
            ' This outer handler catches failures of the query and anything outside the
            ' per-control handler, and it shows the message whatever IgnoreErr is.
            MsgBox("程序错误来自过程ReadData，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

End Module
