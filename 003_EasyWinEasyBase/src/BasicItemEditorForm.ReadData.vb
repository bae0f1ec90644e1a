' Loads the record whose FID is the given ID into the editor form's property grids and image tabs.
' It also decides whether the record may be edited, from the form's Editable setting, the record
' lock, the record's FCheck state and a before-edit event that handlers may cancel. The steps run
' in order: commit the pending cell edit, offer to save unsaved changes, check the lock, fetch the
' row, raise the before-edit event, lock the row, fill every tab, then set the caption, check
' buttons and edit mode. State shared with the rest of the form includes IsReadData, CancelEdit,
' ItemID, EditMode and stbHelp.Tag, which carries the read-only reason shown in the caption.
Imports Easy.Win.EasyUser
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.Win.Input
Imports Easy.Win.EasyPrint

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

#Region "私有函数过程：数据处理"
    ''' <summary>
    ''' Returns False when ID is 0, or when the user declines to save pending changes, because Exit
    ''' Function leaves the Boolean default of False. Otherwise it returns True, even when no row
    ''' matches; in that case the tabs keep their old contents but ItemID, the events and the
    ''' caption are still updated.
    ''' </summary>
    Friend Function ReadData(ByVal ID As Integer) As Boolean
        Dim Rc As Boolean
        Dim strLockCode As String
        Dim Editable As Boolean
        Dim strLockComputerName, strLockUserName As String
        Dim CurrentTabIndex, CurrentRow As Integer
        Dim MyGrid As EasyGrid
        Dim MyDP As EasyDatePicker
        Dim MyDoc As EasyDocument
        Dim MyCS As C1.Win.C1FlexGrid.CellStyle
        Dim MyColor As EasyColor
        Dim GT As Object
        Dim strSubString, strString, strDisplayField As String
        Dim iPos As Integer
        Dim MyMS As System.IO.MemoryStream
        Dim MyImage As EasyImage

        Dim dr As System.Data.DataRow
        Dim MyEventArgs As EventHandler.BasicBeginEditEventArgs
        Dim DataEditor As BasicDataEditor

        If ID = 0 Then
            Return False
        End If

        ' Committing the open cell edit first lets an edit still in progress count as a change
        ' before cmdSave is checked.
        If TypeOf Me.PropPage.SelectedTab.Tag Is EasyGrid Then
            MyGrid = CType(Me.PropPage.SelectedTab.Tag, EasyGrid)
            MyGrid.FinishEditing()
        End If

        ' An enabled cmdSave means unsaved changes; declining in AskSaveData aborts the load and
        ' leaves the current record shown.
        If Me.cmdSave.Enabled = True Then
            If Me.AskSaveData() = False Then
                Exit Function
            Else
                Me.cmdSave.Enabled = False
            End If
        End If

        DataEditor = New BasicDataEditor(Me)

        ' Starts from the form-level setting and can only be narrowed below; if the form is not
        ' editable, the lock check, the check-status rule and the before-edit event are all
        ' skipped.
        Editable = Me.Editable
        If Editable Then
            ' IsDataLocked reports whether the record is locked and returns through its ByRef
            ' arguments the locking computer, user and lock code.
            Rc = EasyUser.IsDataLocked(Me.SQLTableName, CStr(ID), False, strLockComputerName, strLockUserName, strLockCode)
            ' A lock counts as the user's own only when the table has FModifyDate and the same
            ' machine and login user hold it; any other lock makes the record read-only, and
            ' stbHelp.Tag keeps the lock code for the caption.
            If Rc Then
                '用户自己锁定的，可以编辑
                If DataEditor.ItemExist("FModifyDate") AndAlso strLockComputerName = Environment.MachineName AndAlso strLockUserName = EasyUser.GetLoginUserRealName Then
                    Editable = True
                    Me.stbHelp.Tag = ""
                    Me.cmdCheck.Enabled = True
                    Me.cmdUnCheck.Enabled = True
                Else
                    Editable = False
                    Me.stbHelp.Tag = strLockCode
                    Me.cmdCheck.Enabled = False
                    Me.cmdUnCheck.Enabled = False
                End If
            Else
                Editable = True
                Me.stbHelp.Tag = ""
                Me.cmdCheck.Enabled = True
                Me.cmdUnCheck.Enabled = True
            End If
        End If

        ' The row is fetched by appending a WHERE clause on the table's FID to the form's
        ' SQLString.
        dr = CnnMain.GetSingleRow(Me.SQLString & " Where " & SQLTableName & ".FID=" & ID)

        If Not dr Is Nothing Then
            If Editable Then
                '标识为“已审核”后的编辑权限，根据“审核后是否可以修改”确定
                If Me.CheckActive AndAlso CBool(EasyFC.IsNull(dr.Item("FCheck"), False, "", False)) Then
                    Editable = Me.EditableAfterCheck
                    If Not Editable Then
                        Me.stbHelp.Tag = "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")"
                    End If
                End If
            End If

            If Editable Then
                Dim BeforeEditEventArgs As EventHandler.BasicBeforeEditEventArgs
                '}}到编辑前事件
                BeforeEditEventArgs = New EventHandler.BasicBeforeEditEventArgs
                BeforeEditEventArgs._DataEditor = DataEditor
                BeforeEditEventArgs._ItemClassID = Me.ItemClassID
                BeforeEditEventArgs._ItemID = ID
                If Editable Then
                    ModMain.IEventHandler._BasicBeforeEdit(BeforeEditEventArgs)
                End If
                CancelEdit = BeforeEditEventArgs.Cancel
                BeforeEditEventArgs = Nothing
                Editable = Not CancelEdit
                ' The check and uncheck buttons follow the final editability after any veto.
                Me.cmdCheck.Enabled = Editable
                Me.cmdUnCheck.Enabled = Editable
            End If

            ' This flag stays True while the grid values are filled below and is cleared
            ' afterwards, including when no row was found.
            IsReadData = True

            If Editable Then
                ' The lock is taken only after every veto has passed, so opening a record
                ' read-only leaves no lock behind.
                EasyUser.LockData(Me.SQLTableName, CStr(ID), Nothing)
            End If


            ' Each tab's Tag holds an EasyGrid; any tab whose Tag is not a grid is cast directly
            ' to EasyImage.
            For CurrentTabIndex = 0 To Me.PropPage.TabPages.Count - 1
                If TypeOf Me.PropPage.TabPages(CurrentTabIndex).Tag Is EasyGrid Then
                    '设置表格可编辑状态
                    MyGrid = CType(Me.PropPage.TabPages(CurrentTabIndex).Tag, EasyGrid)
                    MyGrid.AllowEditing = Editable

                    For CurrentRow = 0 To MyGrid.Rows.Count - 1  '后面有addnew存在，所以这里改为rows.count

                        ' Rows with an empty SrcTable read their column named in SQLColumnName;
                        ' the other rows build their text from "|"-separated descriptors kept in
                        ' cell Tags.
                        If Trim(CType(MyGrid.Item(CurrentRow, "SrcTable"), String)) = "" Then '这部分处理自己的数据

                            ' A logical value is shown as 1 or 0, and null becomes 0.
                            If MyGrid.Item(CurrentRow, "DataType") = "逻辑" Then
                                '数据类型为逻辑的
                                MyGrid.Item(CurrentRow, "Value") = IIf(EasyFC.IsNull(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), False, "", False), 1, 0)

                            ElseIf MyGrid.Item(CurrentRow, "DataType") = "日期" Then
                                '数据类型为日期的

                                If IsDBNull(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName"))) Then
                                    MyGrid.Item(CurrentRow, "Value") = ""
                                Else
                                    ' The date picker stored in the Value cell's Tag sets the
                                    ' text: ShortTime gives, for example, "14:05", LongTime gives
                                    ' "14:05:30", and any other format keeps the raw value.
                                    MyDP = CType(MyGrid.Cell(CurrentRow, "Value").Tag, EasyDatePicker)
                                    Select Case MyDP.Format
                                        Case "ShortTime"
                                            MyGrid.Item(CurrentRow, "Value") = Strings.Format(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), "HH:mm")
                                        Case "LongTime"
                                            MyGrid.Item(CurrentRow, "Value") = Strings.Format(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), "HH:mm:ss")
                                        Case Else
                                            MyGrid.Item(CurrentRow, "Value") = dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName"))
                                    End Select
                                End If
                            ElseIf MyGrid.Item(CurrentRow, "DataType") = "文档" Then
                                '数据类型为文档的

                                MyDoc = CType(MyGrid.Cell(CurrentRow, "Value").Tag, EasyDocument)
                                ' Store type 0 keeps the document content in the row itself; other
                                ' types keep a file name, which is copied to StoreFileName and
                                ' OriginalFileName.
                                If MyDoc.DB_StoreType = 0 Then
                                    If Not IsDBNull(dr.Item(MyDoc.DB_FieldName)) Then
                                        MyDoc.Value = dr.Item(MyDoc.DB_FieldName)
                                    Else
                                        MyDoc.Value = Nothing
                                    End If
                                    MyDoc.UserFileName = EasyFC.IsNull(dr.Item(MyDoc.DB_UserFileNameStoreField), "", "", False)
                                Else
                                    MyDoc.Value = EasyFC.IsNull(dr.Item(MyDoc.DB_FieldName), "", "", False)
                                    If MyDoc.DB_UserFileNameStoreField <> "" Then
                                        MyDoc.UserFileName = EasyFC.IsNull(dr.Item(MyDoc.DB_UserFileNameStoreField), "", "", False)
                                    Else
                                        MyDoc.UserFileName = ""
                                    End If
                                    MyDoc.StoreFileName = MyDoc.Value
                                    MyDoc.OriginalFileName = MyDoc.Value
                                End If
                                MyGrid.Item(CurrentRow, "Value") = MyDoc.Text
                            ElseIf MyGrid.Item(CurrentRow, "DataType") = "颜色" Then
                                ' SrcField holds the color as an ARGB integer, and null becomes 0,
                                ' which FromArgb turns into fully transparent. The cell gets a
                                ' style named after the column the first time, so its background
                                ' can show the color.
                                MyGrid.Item(CurrentRow, "SrcField") = EasyFC.IsNull(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), 0, "", False)
                                MyColor = CType(MyGrid.Cell(CurrentRow, "Value").Tag, EasyColor)
                                MyCS = MyGrid.Cell(CurrentRow, "Value").Style
                                If MyCS Is Nothing Then
                                    MyCS = MyGrid.Styles.Add(MyGrid.Item(CurrentRow, "SQLColumnName"))
                                    MyGrid.Cell(CurrentRow, "Value").Style = MyCS
                                End If
                                MyCS.BackColor = System.Drawing.Color.FromArgb(CType(MyGrid.Item(CurrentRow, "SrcField"), Integer))
                                MyColor.Value = CType(MyGrid.Item(CurrentRow, "SrcField"), Integer)
                            Else
                                ' An empty SrcField Tag means a plain text value; otherwise the
                                ' Value cell's Tag is a late-bound lookup control that turns the
                                ' stored value into display text and supplies the filter and
                                ' source values.
                                If MyGrid.Cell(CurrentRow, "SrcField").Tag = "" Then
                                    MyGrid.Item(CurrentRow, "Value") = EasyFC.IsNull(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), "", "", False)
                                Else
                                    GT = MyGrid.Cell(CurrentRow, "Value").Tag
                                    GT.Value(False) = EasyFC.IsNull(dr.Item(MyGrid.Item(CurrentRow, "SQLColumnName")), "", "", False)
                                    MyGrid.Item(CurrentRow, "DisplayField") = GT.Text
                                    MyGrid.Item(CurrentRow, "FilterField") = GT.Field(GT.TextField)
                                    MyGrid.Item(CurrentRow, "SrcField") = GT.Field(GT.ValueField)
                                    MyGrid.Item(CurrentRow, "Value") = GT.Text
                                End If
                            End If
                        Else
                            '带数据来源的，只有可能是下拉框,日期选择控件  2003.09.10
                            strSubString = EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "DisplayField").Tag), "|", 3S)
                            strString = ""
                            If strSubString = "" Then
                                strString = EasyFC.IsNull(dr.Item(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "DisplayField").Tag), "|", 1S)), "", "", False)
                            Else
                                For iPos = 1 To EasyFC.GetSubStringN(strSubString, "+")
                                    strDisplayField = EasyFC.GetSubString(strSubString, "+", iPos)
                                    If Trim(strDisplayField) = "" Then
                                        strString = strString & strDisplayField
                                    Else
                                        Select Case LCase(Trim(strDisplayField))
                                            Case LCase(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "DisplayField").Tag), "|", 2S))
                                                strDisplayField = EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "DisplayField").Tag), "|", 1S)
                                            Case LCase(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "FilterField").Tag), "|", 2S))
                                                strDisplayField = EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "FilterField").Tag), "|", 1S)
                                            Case LCase(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "SrcField").Tag), "|", 2S))
                                                strDisplayField = EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "SrcField").Tag), "|", 1S)
                                        End Select
                                        strString = strString & EasyFC.IsNull(dr.Item(strDisplayField), "", "", False)
                                    End If
                                Next
                            End If
                            MyGrid.Item(CurrentRow, "DisplayField") = strString
                            ' The filter and source values come from the columns named in part 1
                            ' of their own Tags.
                            MyGrid.Item(CurrentRow, "FilterField") = EasyFC.IsNull(dr.Item(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "FilterField").Tag), "|", 1S)), "", "", False)
                            MyGrid.Item(CurrentRow, "SrcField") = EasyFC.IsNull(dr.Item(EasyFC.GetSubString(CStr(MyGrid.Cell(CurrentRow, "SrcField").Tag), "|", 1S)), "", "", False)
                            ' The Value cell shows the composed display text.
                            MyGrid.Item(CurrentRow, "Value") = MyGrid.Item(CurrentRow, "DisplayField")
                        End If

                        '定位到无修改状态
                        MyGrid.ItemState(CurrentRow, "Value") = EasyGrid.ModifiedStateEnum.NotModified
                        ' After the value is marked unmodified, memo rows and text rows whose
                        ' DataType Tag length is at least 500 are auto-sized, with their height
                        ' kept at no less than CommentMinHeight.
                        If MyGrid.Item(CurrentRow, "DataType") = "备注" _
                        Or (MyGrid.Item(CurrentRow, "DataType") = "文本" _
                        AndAlso Val(MyGrid.Cell(CurrentRow, "DataType").Tag) >= 500) Then
                            MyGrid.AutoSizeRow(CurrentRow)
                            If MyGrid.Rows(CurrentRow).Height < Me.CommentMinHeight Then
                                MyGrid.Rows(CurrentRow).Height = Me.CommentMinHeight
                            End If
                        End If
                    Next

                    MyGrid = Nothing

                Else
                    '设置图像
                    MyImage = CType(Me.PropPage.TabPages(CurrentTabIndex).Tag, EasyImage)

                    ' A null image field clears the picture, its location and the stored bytes.
                    If Not IsDBNull(dr(MyImage.DB_FieldName)) Then

                        ' Store type 0 keeps the picture bytes in the row, decoded through a
                        ' memory stream, and an empty array clears the image. Other types keep a
                        ' file name, so the location becomes the image server base plus
                        ' DB_ServerStorePath, "/", and the name; for example, a path "img" and a
                        ' name "a.jpg" give the base followed by "img/a.jpg".
                        If MyImage.DB_StoreType = 0 Then
                            ' Sql Server
                            MyImage.StoreFileData = dr.Item(MyImage.DB_FieldName)
                            If MyImage.StoreFileData.Length > 0 Then
                                MyMS = New System.IO.MemoryStream(MyImage.StoreFileData)
                                MyImage.Image = Image.FromStream(MyMS)
                                MyMS = Nothing
                            Else
                                MyImage.Image = Nothing
                                MyImage.StoreFileData = Nothing
                            End If
                        Else
                            ' AccessSql  2003.06.25
                            MyImage.Image = Nothing
                            If dr.Item(MyImage.DB_FieldName) <> "" Then
                                MyImage.ImageLocation = EasyFC.ImageLoadServer(CnnMain) & MyImage.DB_ServerStorePath & "/" & dr.Item(MyImage.DB_FieldName)
                            Else
                                MyImage.ImageLocation = ""
                            End If
                            MyImage.StoreFileData = Nothing
                        End If

                    Else
                        MyImage.Image = Nothing
                        MyImage.ImageLocation = ""
                        MyImage.StoreFileData = Nothing
                    End If

                    ' The loaded location is recorded as both the original file name and the URL,
                    ' and DataModified is reset so the freshly loaded picture does not count as a
                    ' change.
                    MyImage.OriginalFileName = MyImage.ImageLocation
                    MyImage.DB_ImageUrl = MyImage.ImageLocation

                    MyImage.DataModified = False

                    MyImage = Nothing
                    '图像处理工具栏显示控制
                    Me.cmdGetImageMenu.Visible = (Editable And (Me.PropPage.TabPages(CurrentTabIndex).Tag.DB_Editable))
                    cmdImageClear.Visible = (Editable And (Me.PropPage.TabPages(CurrentTabIndex).Tag.DB_Editable))

                End If
            Next

            ' The first tab is titled with the trimmed FName plus a localized suffix. A read-only
            ' marker is added when the first tab's grid does not allow editing, so that tab's Tag
            ' must be a grid.
            Me.TabPage1.Tag = Trim(CStr(dr("FName"))) & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String1", "的属性")
            Me.TabPage1.Text = Me.TabPage1.Tag & IIf(Me.PropPage.TabPages(0).Tag.AllowEditing = False, "(" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String4", "只读") & ")", "")

            ' 初始化审核功能
            If CheckActive Then
                ' Exactly one of the check and uncheck buttons is shown: check for an unchecked
                ' record, uncheck for a checked one.
                cmdCheck.Visible = Not EasyFC.IsNull(dr.Item("FCheck"), False, "", False)
                cmdUnCheck.Visible = EasyFC.IsNull(dr.Item("FCheck"), False, "", False)
            End If

        End If

        IsReadData = False

        ' ItemID is set even when no row was found, so the events below always report the
        ' requested ID.
        Me.ItemID = ID

        ' The record-changed event is raised on every load that gets this far, before the
        ' begin-edit event.
        Dim BasicRecordChangedEventArgs As New EventHandler.BasicRecordChangedEventArgs
        '}}实体或记录被改变事件
        BasicRecordChangedEventArgs._DataEditor = DataEditor
        BasicRecordChangedEventArgs._ItemClassID = Me.ItemClassID
        BasicRecordChangedEventArgs._ItemID = Me.ItemID
        ModMain.IEventHandler._BasicRecordChanged(Me, BasicRecordChangedEventArgs)
        BasicRecordChangedEventArgs = Nothing
        '到编辑模式
        If Editable Then
            Me.Text = Me.ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strEdit", "修改")
            Me.EditMode = OperateModeEnum.Edit

            Dim EventArgs2 As EventHandler.BasicBeginEditEventArgs
            EventArgs2 = New EventHandler.BasicBeginEditEventArgs
            EventArgs2._DataEditor = DataEditor
            EventArgs2._ItemClassID = Me.ItemClassID
            EventArgs2._ItemID = Me.ItemID
            ModMain.IEventHandler._BasicBeginEdit(Me, EventArgs2)
            EventArgs2 = Nothing
        Else
            Me.Text = Me.ClassName + IIf(Me.stbHelp.Tag <> "", "—", "") & Me.stbHelp.Tag
            Me.EditMode = OperateModeEnum.Brow
        End If

        DataEditor = Nothing

        Return True
    End Function

#End Region


End Class
