' Puts the item editor form into add mode and asks whether changed data should be saved. AddNew
' walks every property tab. Grid tabs have their rows reset to default values, looked up in each
' row's source table where one is set. Other tabs hold an EasyImage, which is cleared or, when
' copying, gets its stored bytes from the server. The before-add event can cancel the step only
' when it comes from the New button, and the begin-add event fires last, after EditMode is Add.
' AskSaveData turns a Yes/No/Cancel prompt into a continue-or-stop result.
#Region "Imports 引用"
Imports System.IO
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.Input.EasyControl
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC
Imports Easy.Win.MiriBex
Imports Easy.Win.MiriBex.BaseControl
Imports Easy.Win.EasyBase.ModMain
Imports System.Runtime.InteropServices
#End Region

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

#Region "公共变量"

#End Region

#Region "私有变量"

#End Region

#Region "内部变量"
#End Region

#Region "控件"
#End Region

    '功能:开始新增
    '入口:CopyData:是否新编复制数据,CommandClick:是否点击[新编]按钮
    Private Function AddNew(ByVal CopyData As Boolean, Optional ByVal CommandClick As Boolean = False) As Boolean
        ' Only a click on the New button raises the before-add event; a handler that sets Cancel
        ' ends the function here with its default False, leaving the form unchanged.
        If CommandClick Then
            '执行前置事件
            Dim S As New EventHandler.BasicBeforeAddEventArgs
            S.ItemClassID = ItemClassID
            S.ParentID = Me.ParentID
            IEventHandler._BasicBeforeAdd(S)
            If S.Cancel Then
                Exit Function
            End If
        End If
        '如果是修改,解锁数据
        If Me.EditMode = OperateModeEnum.Edit AndAlso ItemID > 0 Then
            ' Releases the lock on the record that was being edited before the form switches to a
            ' new item.
            EasyUser.UnLockData(SQLTableName, Me.ItemID)
        End If
        Dim I, J As Integer, strSQL As String, R As DataRow, C1 As EasyGrid
        Dim strSrcField As String, strValue As Object, strDefaultValue As String, Doc As Easy.Win.Input.EasyDocument, Doc2 As EasyDocument
        Dim EasyImage1 As EasyImage
        For I = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(I).Tag Is EasyGrid Then
                C1 = PropPage.TabPages(I).Tag
                C1.AllowEditing = True
                ' FDisabled is reset to 0 even when copying, so the new item starts enabled.
                C1.Item(C1.FindRow("FDisabled", 0, "SQLColumnName", False, True, False), "Value") = 0 '设置缺省值为假可以修改
                If CheckActive AndAlso C1.FindRow("FCheck", 0, "SQLColumnName", False, True, False) >= 0 Then
                    C1.Item(C1.FindRow("FCheck", 0, "SQLColumnName", False, True, False), "Value") = 0 '设置缺省值为未审核
                End If
                ' A code whose default is the literal 自动 is shown as the localized auto-code text
                ' instead of a real value.
                If C1.Item(C1.FindRow("FCode", 0, "SQLColumnName", False, True, False), "DefaultValue") = "自动" Then
                    C1.Item(C1.FindRow("FCode", 0, "SQLColumnName", False, True, False), "Value") = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")
                End If
                ' For a fresh item (not copying and no current ItemID), the parent row is read by
                ' ParentID. The SrcTable tag holds the base query, and the second |-separated part
                ' of each column's tag names the field to read.
                If CopyData = False AndAlso Me.ItemID = 0 Then
                    J = C1.FindRow("FParentID", 0, "SQLColumnName", False, True, False)
                    strSQL = C1.Cell(J, "SrcTable").Tag & " And " & C1.Item(J, "SrcTable") & "." & GetSubString(C1.Cell(J, "SrcField").Tag, "|", 2) & "=" & ParentID
                    R = CnnMain.GetSingleRow(strSQL)
                    If Not R Is Nothing Then
                        C1.Item(J, "Value") = R.Item(GetSubString(C1.Cell(J, "DisplayField").Tag, "|", 2))
                        C1.Item(J, "DisplayField") = R.Item(GetSubString(C1.Cell(J, "DisplayField").Tag, "|", 2))
                        C1.Item(J, "FilterField") = R.Item(GetSubString(C1.Cell(J, "FilterField").Tag, "|", 2))
                        C1.Item(J, "SrcField") = R.Item(GetSubString(C1.Cell(J, "SrcField").Tag, "|", 2))
                    End If
                End If

                For J = 0 To C1.Rows.Count - 1
                    ' Every row is reset when not copying; when copying, only rows whose Editable
                    ' tag is false are reset, and the rest keep the copied value.
                    If CopyData = False Or Not C1.Cell(J, "Editable").Tag Then
                        Select Case LCase(Trim(C1.Item(J, "SQLColumnName")))
                            ' These four columns were already handled above, so they are skipped
                            ' here.
                            Case "fdisabled", "fcheck", "fcode", "fparentid"
                            Case Else
                                If Trim(C1.Item(J, "SrcTable")) = "" Then
                                    ' With no source table and no SrcField tag, the value is set
                                    ' straight from its default.
                                    If C1.Cell(J, "SrcField").Tag = "" Then
                                        C1.Item(J, "Value") = GetDefaultValue(C1.Item(J, "DefaultValue"))
                                    Else
                                        ' Otherwise the Value cell's Tag is an input control that
                                        ' converts the default; its text and field values then
                                        ' fill the four columns.
                                        strValue = C1.Cell(J, "Value").Tag
                                        strValue.Value(False) = GetDefaultValue(C1.Item(J, "DefaultValue"))
                                        C1.Item(J, "DisplayField", , False) = strValue.Text
                                        C1.Item(J, "FilterField", , False) = strValue.Field(strValue.TextField)
                                        C1.Item(J, "SrcField", , False) = strValue.Field(strValue.ValueField)
                                        C1.Item(J, "Value", , False) = strValue.Text
                                    End If
                                Else
                                    ' A lookup row with no default is blanked in all four columns.
                                    If Trim(C1.Item(J, "DefaultValue")) = "" Then
                                        C1.Item(J, "Value") = ""
                                        C1.Item(J, "DisplayField") = ""
                                        C1.Item(J, "FilterField") = ""
                                        C1.Item(J, "SrcField") = ""
                                    Else
                                        strDefaultValue = GetDefaultValue(C1.Item(J, "DefaultValue"))
                                        ' When the source field is not FName, the default is
                                        ' resolved by a query. A default starting with @ is
                                        ' matched on the SrcField column and any other on the
                                        ' FilterField column, with single quotes doubled, so a
                                        ' default resolving to A'B becomes ='A''B'.
                                        If GetSubString(C1.Cell(J, "SrcField").Tag, "|", 2) <> "FName" Then
                                            If Strings.Left(C1.Item(J, "DefaultValue"), 1) = "@" Then
                                                strSQL = C1.Cell(J, "SrcTable").Tag & " And " & Trim(C1.Item(J, "SrcTable")) & "." & GetSubString(C1.Cell(J, "SrcField").Tag, "|", 2) & "='" & Replace(strDefaultValue, "'", "''") & "'"
                                            Else
                                                strSQL = C1.Cell(J, "SrcTable").Tag & " And " & Trim(C1.Item(J, "SrcTable")) & "." & GetSubString(C1.Cell(J, "FilterField").Tag, "|", 2) & "='" & Replace(strDefaultValue, "'", "''") & "'"
                                            End If

                                            R = CnnMain.GetSingleRow(strSQL)
                                            ' If no row matches, the four columns keep their
                                            ' earlier contents.
                                            If Not R Is Nothing Then
                                                C1.Item(J, "Value") = R.Item(GetSubString(C1.Cell(J, "DisplayField").Tag, "|", 2))
                                                C1.Item(J, "DisplayField") = R.Item(GetSubString(C1.Cell(J, "DisplayField").Tag, "|", 2))
                                                C1.Item(J, "FilterField") = R.Item(GetSubString(C1.Cell(J, "FilterField").Tag, "|", 2))
                                                C1.Item(J, "SrcField") = R.Item(GetSubString(C1.Cell(J, "SrcField").Tag, "|", 2))
                                            End If
                                        Else
                                            ' An FName source stores the default text directly in
                                            ' all four columns without a query.
                                            C1.Item(J, "Value") = strDefaultValue
                                            C1.Item(J, "DisplayField") = strDefaultValue
                                            C1.Item(J, "FilterField") = strDefaultValue
                                            C1.Item(J, "SrcField") = strDefaultValue
                                        End If
                                    End If
                                End If
                                '如果是文档类型,设置为缺省状态
                                If C1.Item(J, "DataType") = "文档" Then
                                    ' SingleField documents are cleared to Nothing; other
                                    ' documents get an empty value and no original file name.
                                    Doc2 = C1.Cell(J, "Value").Tag
                                    If Doc2.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField Then
                                        Doc2.Value(False) = Nothing
                                    Else
                                        Doc2.Value(False) = ""
                                        Doc2.OriginalFileName = ""
                                    End If
                                End If
                        End Select
                    Else
                        ' A kept MultiField document holds a server file name in Value(True). When
                        ' copying, that name is replaced by the file bytes read from the server
                        ' store path, and the original file name is cleared.
                        If C1.Item(J, "DataType") = "文档" Then
                            Doc = C1.Cell(J, "Value").Tag
                            If Doc.DB_StoreType = EasyDocument.StoreTypeEnum.MultiField Then
                                If TypeOf Doc.Value(True) Is String AndAlso Doc.Value(True) <> "" Then
                                    Doc.Value(False) = GetServerFileBytes(CnnMain, Doc.DB_ServerStorePath & "/" & Doc.Value(True))
                                End If
                                Doc.OriginalFileName = ""
                            End If
                        End If

                    End If
                Next
            Else
                EasyImage1 = PropPage.TabPages(I).Tag
                ' Images are cleared unless copying and the image is marked DB_IsCopy. A copied
                ' MultiField image loads its bytes from the server only if none are held yet,
                ' using the file name part of ImageLocation.
                If CopyData = False Or EasyImage1.DB_IsCopy = False Then
                    EasyImage1.Image = Nothing
                    EasyImage1.ImageLocation = ""
                    EasyImage1.DB_ImageUrl = ""
                    EasyImage1.StoreFileData = Nothing
                Else
                    If EasyImage1.DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then
                        If EasyImage1.StoreFileData Is Nothing Then
                            EasyImage1.StoreFileData = GetServerFileBytes(CnnMain, EasyImage1.DB_ServerStorePath & "/" & Path.GetFileName(EasyImage1.ImageLocation))
                        End If
                    End If
                End If
                EasyImage1.OriginalFileName = ""
                ' These two buttons follow the DB_Editable of the last image tab in the loop,
                ' since each image tab overwrites them.
                Me.cmdGetImageMenu.Visible = EasyImage1.DB_Editable
                Me.cmdImageClear.Visible = EasyImage1.DB_Editable
            End If


        Next

        PropPage.SelectedIndex = 0
        ' The Tag is used late-bound, so the first tab must hold a grid that has an FName row;
        ' that row is selected.
        PropPage.TabPages(0).Tag.Row = PropPage.TabPages(0).Tag.FindRow("FName", 0, "SQLColumnName")
        ' Save starts disabled for the new item.
        cmdSave.Enabled = False
        ' When checking is active, a new item is unchecked, so only Check is offered.
        If CheckActive Then
            cmdCheck.Visible = True
            cmdUnCheck.Visible = False
        End If
        Me.TabPage1.Text = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String2", "项目属性")
        ' EditMode is set before the begin-add event so handlers already see Add mode; the event
        ' receives a BasicDataEditor built on this form.
        Me.EditMode = OperateModeEnum.Add
        '执行开始新增事件
        Dim S1 As New EventHandler.BasicBeginAddEventArgs
        Dim DataEditor As BasicDataEditor = New BasicDataEditor(Me)
        S1._DataEditor = DataEditor
        S1._ItemClassID = Me.ItemClassID
        IEventHandler._BasicBeginAdd(S1)
        Return True
    End Function

    '功能:提示是否保存数据
    '入口:
    '出口:True:已保存或不保存继续,Flase:用户取消
    Private Function AskSaveData() As Boolean
        Dim answer As MsgBoxResult
        Dim msg As String

        msg = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt1", "数据已更改，是否保存？")

        ' Yes is the default button, so pressing Enter takes the save path.
        answer = MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))

        ' Yes returns SaveData's result, so a failed save also stops the caller; No continues
        ' without saving; Cancel stops.
        Select Case answer
            Case MsgBoxResult.Yes
                Return SaveData()
            Case MsgBoxResult.No
                Return True
            Case MsgBoxResult.Cancel
                Return False
        End Select
    End Function

End Class
