Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Easy.Win.Input
Imports Easy.Win.MiriBex
Imports C1.Win.C1FlexGrid

Partial Public Class BasicItemEditorForm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the item shown in the form's tabs and returns True only when every check, the database
    ''' writes, the after-save handler and the file uploads all succeed; every other path returns
    ''' False. Grid tabs supply rows keyed by SQLColumnName, whose values become INSERT column and
    ''' value lists or an UPDATE SET list. Image tabs add one column each. t_Item and SQLTableName
    ''' are then written inside a transaction on CnnMain, which is committed only after the
    ''' after-save handler and the server file uploads.
    ''' </summary>
    Friend Function SaveData() As Boolean
        Dim intCount As Integer
        Dim GridX As EasyGrid
        Dim GridRow, intRowIndex As Integer, RowItemIDGrid As EasyGrid
        Dim strNames As String, strSetKeyWord As String, strValues As String, strDataMark As String
        ' Only the selected tab's grid is finished editing, so its pending cell edit reaches the
        ' buffer. GridX later supplies the FParentID, FCode, FName, FDisabled, FCheck and FID
        ' rows. It is that selected grid, or the first tab's Tag when the selected tab is not a
        ' grid.
        If TypeOf PropPage.SelectedTab.Tag Is EasyGrid Then
            GridX = PropPage.SelectedTab.Tag
            GridX.FinishEditing()
            ' A current row with a SrcTable is a lookup row. Its Value cell is replaced with the
            ' DisplayField text, while its SrcField is what gets stored further down.
            If GridX.Item(GridX.Row, "SrcTable", EasyGrid.BufferNameEnum.PrimaryBuffer, True) <> "" Then
                GridX.Item(GridX.Row, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = GridX.Item(GridX.Row, "DisplayField", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            End If
        Else
            GridX = PropPage.TabPages(0).Tag
        End If
        ' In Edit mode every grid is scanned for the fmodifydate row, and its value is compared
        ' with FModifyDate read from the server for this FID. An empty grid value against a
        ' non-empty server value, or two dates that differ, stops the save with a version-mismatch
        ' message. Add mode skips the check.
        If EditMode = OperateModeEnum.Edit Then
            For GridRow = 0 To PropPage.TabPages.Count - 1
                If TypeOf PropPage.TabPages(GridRow).Tag Is EasyGrid Then
                    With CType(PropPage.TabPages(GridRow).Tag, EasyGrid)
                        For intRowIndex = 0 To .Rows.Count - 1
                            If LCase(Trim(.Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True))) = "fmodifydate" Then
                                ' Read once for each fmodifydate row found; the server value comes
                                ' back as a string so it can be tested against "" and passed to
                                ' CDate.
                                Dim aryTemp As String = EasyFC.IsNull(CnnMain.GetSingleValue("Select FModifyDate from " & Me.SQLTableName & " where FID=" & Me.ItemID), "", "", False).ToString
                                If .Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = Nothing Then
                                    If aryTemp <> "" Then
                                        MsgBox("当前数据与服务器数据版本不同，请刷新数据后重新修改！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                        Exit Function
                                    End If
                                Else
                                    ' Compared as dates, so two texts in different formats that
                                    ' name the same moment pass.
                                    If CDate(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) <> CDate(aryTemp) Then
                                        MsgBox("当前数据与服务器数据版本不同，请刷新数据后重新修改！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                        Exit Function
                                    End If
                                End If
                                ' The grid and row of the last fmodifydate row found are
                                ' remembered, so each failure path below can put that row's date
                                ' back.
                                RowItemIDGrid = PropPage.TabPages(GridRow).Tag
                                intCount = intRowIndex
                            End If
                        Next
                    End With
                End If
            Next
        End If

        ' The before-save handler receives the form wrapped in a BasicDataEditor, plus the class,
        ' item, parent and mode. Setting Cancel stops the save and returns False before this
        ' method writes anything.
        Dim EventArg As New EventHandler.BasicSaveEventArgs
        Dim DataEditorForm As New BasicDataEditor(Me)
        EventArg._DataEditor = DataEditorForm
        EventArg._ItemClassID = ItemClassID
        EventArg._ItemID = ItemID
        EventArg._ParentID = ParentID
        EventArg._EditMode = EditMode
        IEventHandler._BasicBeforeSave(Me, EventArg)
        DataEditorForm = Nothing
        If EventArg.Cancel = True Then
            ' This method has not begun a transaction yet, so only one already open on CnnMain is
            ' rolled back.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EventArg = Nothing
            Exit Function
        End If
        EventArg = Nothing

        Dim intRow As Integer, strCode As String, intParentIDRowIndex As Integer

        Dim strNodeKey As String, strSrcFilterText As String, strParentNodeKey As String, strOldCode As String, strName As String, strParentFullName As String, strTemp As String
        ' The modify date as read, put back into the grid wherever the save stops below.
        If Not RowItemIDGrid Is Nothing Then strOldCode = RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
        ' FindRow locates the row whose SQLColumnName is FParentID. ParentID is taken from its
        ' SrcField through Val, so a blank or non-numeric key gives 0.
        intParentIDRowIndex = GridX.FindRow("FParentID", 0, "SQLColumnName", False, True, True)
        ParentID = Val(GridX.Item(intParentIDRowIndex, "SrcField", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
        ' DataStyle 1 items form a tree whose FNodeKey strings hold NodeKeyLength characters per
        ' level, so a key's level is its length divided by NodeKeyLength. The parent's key is read
        ' here and used for the checks, the code format and the new node key.
        If (Me.DataStyle = 1) Then
            strSrcFilterText = GridX.Item(intParentIDRowIndex, "FilterField", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            strParentNodeKey = CnnMain.GetSingleValue("Select FNodeKey From " & Me.SQLTableName & " Where FID=" & ParentID)
            ' The loop and level checks run only when the parent cell was changed and its
            ' FilterField is non-empty and differs from the loaded one.
            If GridX.ItemState(intParentIDRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.DataModified Then
                If strSrcFilterText <> GridX.ItemOriginal(intParentIDRowIndex, "FilterField", EasyGrid.BufferNameEnum.PrimaryBuffer) AndAlso strSrcFilterText <> "" Then
                    strNodeKey = GridX.Item(GridX.FindRow("FNodeKey", 0, "SQLColumnName", False, True, True), "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    If EditMode = OperateModeEnum.Edit Then
                        ' The count is non-zero when the new parent's key starts with this item's
                        ' key, meaning the parent is the item itself or one of its descendants.
                        ' Example with NodeKeyLength 3: for item key "001", a new parent key
                        ' "001004" matches "001%" and is refused, while parent "002" is not.
                        If CnnMain.GetSingleValue("select count(*) from " & Me.SQLTableName & " Where FNodeKey like '" & strNodeKey & "%' And FNodeKey='" & strParentNodeKey & "'") > 0 Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            MsgBox(EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt4", "不能将自身或下级组设为上级组！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Function
                        End If
                    End If
                    If GroupLevels > 0 Then
                        ' The item would sit one level below the parent. Example: with
                        ' NodeKeyLength 3 and GroupLevels 3, parent key "001002003" gives 9 / 3 =
                        ' 3, which is not below 3, so the change is refused. A parent key of
                        ' "001002" gives 2 and is allowed.
                        If (Len(Trim(strParentNodeKey)) / NodeKeyLength) >= GroupLevels Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            MsgBox(EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt5", "本基础资料数据组别设置级数不能超过 ") & GroupLevels & EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt6", " 级！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If

        ' strTypedCode keeps the code as typed, so later failure paths can tell a code GetDBKey
        ' generated from one the user entered.
        intRow = GridX.FindRow("FCode", 0, "SQLColumnName", False, True, True)
        Dim strTypedCode As String = GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
        ' In each branch a blank code is sent to GetDBKey as "自动". The loaded code is passed as
        ' the original value when it is not blank, otherwise the current one. For DataStyle 0,
        ' CodeType 0 uses Format alone, and any other CodeType prefixes Format with the parent
        ' row's FilterField.
        If (Me.DataStyle = 0) Then
            If (Me.CodeType = 0) Then
                strCode = EasyUser.GetDBKey(SQLTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.String, IIf(Trim(GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "", "自动", GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), Format, "", False, True, EditMode, IIf(Trim(GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer)) <> "", GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer), GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "", "", "此代码已使用！")
            Else
                strCode = EasyUser.GetDBKey(SQLTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.String, IIf(Trim(GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "", "自动", GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), GridX.Item(intParentIDRowIndex, "FilterField", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & Format, "", False, False, EditMode, IIf(Trim(GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer)) <> "", GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer), GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "", "", "此代码已使用！")
            End If
        Else
            ' For tree data Format holds one pattern per level, separated by ">", and the segment
            ' for the new item's level is taken. Example: NodeKeyLength 2 and parent key "0103"
            ' give 4 / 2 + 1 = 3, the third segment. A missing or blank segment falls back to
            ' "##".
            strTemp = EasyFC.GetSubString(Format, ">", (Len(strParentNodeKey) / NodeKeyLength) + 1)
            If Trim(strTemp) = "" Then strTemp = "##"
            strCode = EasyUser.GetDBKey(SQLTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.String, IIf(Trim(GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "", "自动", GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), strTemp, strSrcFilterText, False, False, EditMode, IIf(Trim(GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer)) <> "", GridX.ItemOriginal(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer), GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "", "", "此代码已使用！")
            If EditMode = OperateModeEnum.Add Then
                ' Only a new item asks GetDBKey for a node key, passing a pattern of NodeKeyLength
                ' "#" characters and the parent's key. An edited item keeps its stored key, which
                ' is read again before the delete and reinsert further down.
                strNodeKey = EasyUser.GetDBKey(SQLTableName, "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.String, "自动", StrDup(NodeKeyLength, "#"), strParentNodeKey, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", StrDup(NodeKeyLength, "0"), "此代码已使用！")
                ' An empty key means the level is full, which GetDBKey has told the user.
                If strNodeKey = "" Then
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    Exit Function
                End If
            End If
            ' The parent's full name is read through CnnAccount, not CnnMain, and is later joined
            ' with "\" and the item name to form FFullName.
            strParentFullName = CnnAccount.GetSingleValue("Select FFullName from " & Me.SQLTableName & " Where FID=" & ParentID)
        End If
        ' An empty code from GetDBKey stops the save here.
        If strCode = "" Then
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            If Not RowItemIDGrid Is Nothing Then
                RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
            End If
            Exit Function
        Else
            ' The final code is written back into the FCode row so the grid shows it. Failure
            ' paths further on may turn it back into "自动".
            GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strCode
        End If
        ' The shared command's parameters are emptied, so only the image and document parameters
        ' added in the loop below go with the INSERT or UPDATE statements.
        CnnMain.Command.Parameters.Clear()
        ' Every tab is visited. Grid tabs add their rows to strNames and strValues for an INSERT,
        ' or to strSetKeyWord for an UPDATE. Each entry starts with a comma so the lists can
        ' follow the fixed FID and FCode columns. Any tab whose Tag is not a grid is handled as an
        ' EasyImage.
        For GridRow = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(GridRow).Tag Is EasyGrid Then
                With CType(PropPage.TabPages(GridRow).Tag, EasyGrid)
                    For intRowIndex = 0 To .Rows.Count - 1
                        strName = LCase(Trim(.Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                        Select Case strName
                            Case "fmodifydate"
                                ' The value about to be overwritten becomes the date to restore,
                                ' and the row is stamped with the server time, so the stored
                                ' FModifyDate changes on each save.
                                strOldCode = .Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                .Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = Strings.Format(EasyUser.GetServerDate, "yyyy-MM-dd HH:mm:ss")
                            Case "fmodifiedby"
                                .Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = EasyUser.GetLoginUserRealName
                        End Select
                        ' All rows of the first tab pass. Later tabs skip fparentid, fid, fcode,
                        ' fname and fdisabled, plus fcheck when CheckActive is set, and fnodekey
                        ' and ffullname in tree style. And binds tighter than Or here, so for
                        ' DataStyle 0 ffullname still passes.
                        If CBool(GridRow = 0) Or (GridRow > 0 AndAlso _
                                strName <> "fparentid" AndAlso strName <> "fid" AndAlso strName <> "fcode" AndAlso strName <> "fname" AndAlso _
                                strName <> "fdisabled" AndAlso _
                                (CBool(Me.DataStyle = 0) Or (CBool(Me.DataStyle = 1) AndAlso strName <> "fnodekey") And strName <> "ffullname") AndAlso _
                                (Not CheckActive Or CBool(CheckActive AndAlso strName <> "fcheck"))) Then
                            ' fid and fcode, and for tree data fnodekey and ffullname, never enter
                            ' the collected lists, because the INSERT and UPDATE statements below
                            ' write those columns themselves.
                            If (strName <> "fid") And (strName <> "fcode") And (CBool(Me.DataStyle = 0) Or (CBool(Me.DataStyle = 1) AndAlso strName <> "fnodekey") And strName <> "ffullname") Then
                                Dim strModifiedContent As String
                                ' A plain row, with no SrcTable and an empty Tag on its SrcField
                                ' cell, is converted by its DataType. A lookup row stores its
                                ' SrcField key instead.
                                If Trim(.Item(intRowIndex, "SrcTable", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) = "" AndAlso .Cell(intRowIndex, "SrcField").Tag = "" Then
                                    Select Case .Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        Case "日期"
                                            ' The text "-  -" is what an empty date cell holds,
                                            ' and it becomes an empty value.
                                            strModifiedContent = IIf(Trim(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)) <> "-  -", Trim(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)), "")
                                        Case "逻辑"
                                            ' The stored value is always 1 or 0: any cell value
                                            ' other than 1 gives 0.
                                            strModifiedContent = IIf(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1, 1, 0)
                                        Case "文本", "备注"
                                            strModifiedContent = EasyFC.SQLEncode(Trim(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                                        Case "颜色"
                                            ' The colour is taken from SrcField as a number, so a
                                            ' blank entry gives 0.
                                            strModifiedContent = Val(.Item(intRowIndex, "SrcField", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                        Case Else
                                            strModifiedContent = EasyFC.SQLEncode(Trim(.Item(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                                    End Select
                                Else
                                    strModifiedContent = EasyFC.SQLEncode(Trim(.Item(intRowIndex, "SrcField", EasyGrid.BufferNameEnum.PrimaryBuffer, True)))
                                    ' For an "整数" lookup a key of 0 counts as empty, so a required
                                    ' lookup left at 0 fails the check below.
                                    If .Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "整数" AndAlso strModifiedContent = "0" Then strModifiedContent = ""
                                End If
                                ' A required row with an empty value stops the save. Any
                                ' transaction is rolled back, the row's Name is shown, and focus
                                ' moves to its Value cell. The code and modify date are then put
                                ' back before returning False.
                                If .Item(intRowIndex, "MustInput", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 1 AndAlso strModifiedContent = "" Then
                                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                    MsgBox(.Item(intRowIndex, "Name", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt4", "不可空！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                    .SetCellFocus(intRowIndex, "Value")
                                    ' An automatic code goes back to "自动"; a typed one stays.
                                    If GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动" AndAlso strCode <> strTypedCode Then
                                        GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动"
                                    End If
                                    If Not RowItemIDGrid Is Nothing Then
                                        RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                                    End If
                                    Exit Function
                                End If
                                ' Add mode, and Edit mode with UpdateType 0 (which deletes and
                                ' reinserts the record), build full INSERT lists from every row.
                                ' Other edits put only cells whose state is DataModified into the
                                ' SET list.
                                If EditMode = OperateModeEnum.Add Or UpdateType = 0 Then
                                    Select Case .Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        Case "日期"
                                            ' An empty date is left out of the INSERT. A filled
                                            ' one is parsed with CDate and written as "yyyy-MM-dd
                                            ' HH:mm:ss".
                                            If strModifiedContent <> "" Then
                                                strNames = strNames & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                                strValues = strValues & ",'" & Strings.Format(CDate(strModifiedContent), "yyyy-MM-dd HH:mm:ss") & "'"
                                            End If
                                        Case "文档"
                                            strNames = strNames & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                            ' The document object lives in the Value cell's Tag.
                                            ' SingleField storage sends the content as an image
                                            ' parameter named after the column, or DBNull when
                                            ' there is none.
                                            Dim objDocument As Easy.Win.Input.EasyDocument = .Cell(intRowIndex, "Value").Tag
                                            Dim ParaX As Object, strValue As String
                                            If objDocument.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField Then
                                                strValues = strValues & ",@" & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                                ParaX = CnnMain.NewParameter("@" & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True), SqlDbType.Image)
                                                If objDocument.Value(True) Is Nothing Then
                                                    ParaX.Value = DBNull.Value
                                                Else
                                                    ParaX.Value = objDocument.Value(True)
                                                End If
                                                CnnMain.Command.Parameters.Add(ParaX)
                                                ParaX = Nothing
                                            Else
                                                ' With MultiField storage the column holds only a
                                                ' file name. It is the original name's base plus
                                                ' Extension, or a new GUID plus Extension when there
                                                ' was no original name, and it is empty when there
                                                ' is no content. StoreFileName keeps it for the
                                                ' upload after the after-save handler.
                                                If (TypeOf objDocument.Value(True) Is System.Array AndAlso Not objDocument.Value(True) Is Nothing) OrElse objDocument.Value(True) <> "" Then
                                                    If objDocument.OriginalFileName = "" Then
                                                        strValue = System.Guid.NewGuid.ToString & objDocument.Extension
                                                    Else
                                                        strValue = System.IO.Path.GetFileNameWithoutExtension(objDocument.OriginalFileName) & objDocument.Extension
                                                    End If
                                                Else
                                                    strValue = ""
                                                End If
                                                strValues = strValues & ",'" & EasyFC.SQLEncode(strValue) & "'"
                                                objDocument.StoreFileName = strValue
                                            End If
                                        Case Else
                                            ' GetDataMark gives the quote to wrap the value in.
                                            ' With no quote the value is treated as a number
                                            ' through Val, so "" becomes 0 and "12abc" becomes 12.
                                            strDataMark = GetDataMark(.Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            If strDataMark = "" Then strModifiedContent = Val(strModifiedContent)
                                            strNames = strNames & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                            strValues = strValues & "," & strDataMark & strModifiedContent & strDataMark
                                    End Select
                                ' An update writes only changed cells, which relies on the states
                                ' being reset to NotModified after each successful save.
                                ElseIf .ItemState(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.DataModified Then
                                    Select Case .Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        Case "日期"
                                            ' An empty date is set to null here. A filled one goes
                                            ' in as its encoded text, without the reformatting the
                                            ' INSERT path applies.
                                            If strModifiedContent <> "" Then
                                                strSetKeyWord = strSetKeyWord & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "='" & EasyFC.SQLEncode(strModifiedContent) & "'"
                                            Else
                                                strSetKeyWord = strSetKeyWord & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "=null"
                                            End If
                                        Case "文档"
                                            ' The naming rules match the INSERT branch above; the
                                            ' parameter or file name is assigned to the column in
                                            ' the SET list.
                                            Dim objDocument As Easy.Win.Input.EasyDocument = .Cell(intRowIndex, "Value").Tag
                                            Dim ParaX As Object, strValue As String
                                            If objDocument.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField Then
                                                strSetKeyWord = strSetKeyWord & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "=@" & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                                ParaX = CnnMain.NewParameter("@" & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True), SqlDbType.Image)
                                                If objDocument.Value(True) Is Nothing Then
                                                    ParaX.Value = DBNull.Value
                                                Else
                                                    ParaX.Value = objDocument.Value(True)
                                                End If
                                                CnnMain.Command.Parameters.Add(ParaX)
                                                ParaX = Nothing
                                            Else
                                                If (TypeOf objDocument.Value(True) Is System.Array AndAlso Not objDocument.Value(True) Is Nothing) OrElse objDocument.Value(True) <> "" Then
                                                    If objDocument.OriginalFileName = "" Then
                                                        strValue = System.Guid.NewGuid.ToString & objDocument.Extension
                                                    Else
                                                        strValue = System.IO.Path.GetFileNameWithoutExtension(objDocument.OriginalFileName) & objDocument.Extension
                                                    End If
                                                Else
                                                    strValue = ""
                                                End If
                                                strSetKeyWord = strSetKeyWord & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "='" & EasyFC.SQLEncode(strValue) & "'"
                                                objDocument.StoreFileName = strValue
                                            End If
                                        Case Else
                                            strDataMark = GetDataMark(.Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            ' The quoting rule matches the INSERT branch: without
                                            ' a mark the value is numeric through Val.
                                            If strDataMark = "" Then strModifiedContent = Val(strModifiedContent)
                                            strSetKeyWord = strSetKeyWord & "," & .Item(intRowIndex, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "=" & strDataMark & strModifiedContent & strDataMark
                                    End Select
                                End If
                            End If
                        End If
                    Next
                End With
            Else
                ' Each image tab always adds its column to the INSERT lists, but adds it to the
                ' SET list only when DataModified is set. SingleField images go as an image
                ' parameter holding StoreFileData, or DBNull when there is no image.
                With CType(PropPage.TabPages(GridRow).Tag, EasyImage)
                    strNames = strNames & "," & .DB_FieldName
                    If .DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                        strValues = strValues & ",@" & .DB_FieldName
                        If .DataModified Then strSetKeyWord = strSetKeyWord & "," & .DB_FieldName & "=@" & .DB_FieldName
                        Dim ParaX As Object
                        ParaX = CnnMain.NewParameter("@" & .DB_FieldName, SqlDbType.Image)
                        If .Image Is Nothing Then
                            ParaX.Value = DBNull.Value
                        Else
                            ParaX.Value = .StoreFileData
                        End If
                        CnnMain.Command.Parameters.Add(ParaX)
                        ParaX = Nothing
                    Else
                        Dim strFileName As String
                        ' MultiField images store a file name that takes its extension from
                        ' DB_ImageUrl and its base from the original name, or from a new GUID when
                        ' there is no original name. An empty DB_ImageUrl stores an empty name.
                        If .DB_ImageUrl <> "" Then
                            If .OriginalFileName = "" Then
                                strFileName = System.Guid.NewGuid.ToString & System.IO.Path.GetExtension(.DB_ImageUrl)
                            Else
                                strFileName = System.IO.Path.GetFileNameWithoutExtension(.OriginalFileName) & System.IO.Path.GetExtension(.DB_ImageUrl)
                            End If
                        Else
                            strFileName = ""
                        End If
                        strValues = strValues & ",'" & EasyFC.SQLEncode(strFileName) & "'"
                        If .DataModified Then strSetKeyWord = strSetKeyWord & "," & .DB_FieldName & "='" & EasyFC.SQLEncode(strFileName) & "'"
                        .StoreFileName = strFileName
                    End If
                End With
            End If
        Next
        ' When Unique is False no record is written. The code goes back to "自动" if that is its
        ' default, the modify date is restored, and False is returned.
        If Me.Unique = False Then
            If GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动" Then
                GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动"
            End If
            If Not RowItemIDGrid Is Nothing Then
                RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
            End If
            Exit Function
        Else
            If DataStyle = 0 Then
                ' This applies to flat data that must sit on a leaf group, checked when the group
                ' table is t_itemgroup or is registered in t_ItemClass with FDataStyle 1. In that
                ' case the chosen parent group may have no child groups.
                If DataMustAtLeaf AndAlso (LCase(Me.GroupTableName) = "t_itemgroup" Or CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1) Then
                    If CnnMain.GetSingleValue("Select count(*) from " & Me.GroupTableName & " Where FParentID=" & Me.ParentID) > 0 Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动" Then
                            GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动"
                        End If
                        If Not RowItemIDGrid Is Nothing Then
                            RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                        End If
                        MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt5", "指定上级组不是最末子节点，不能保存！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Exit Function
                    Else
                        If Me.GroupLevels > 0 Then
                            ' With GroupLevels set, the parent group must sit exactly on that
                            ' level. Example: with NodeKeyLength 2 and GroupLevels 3, parent key
                            ' "010203" gives 6 / 2 = 3 and passes, while "0102" gives 2 and is
                            ' refused.
                            If CnnMain.GetSingleValue("Select len(FNodeKey)/" & Me.NodeKeyLength & " from " & Me.GroupTableName & " Where FID=" & Me.ParentID) <> Me.GroupLevels Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                ' Here the code is reset to its DefaultValue whatever that is, not
                                ' only when it is "自动".
                                GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                If Not RowItemIDGrid Is Nothing Then
                                    RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                                End If
                                MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt6", "数据必须属于第") & GroupLevels & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt7", "级组别上！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
            ' All writes from here on run in one transaction on CnnMain, begun here unless one is
            ' already open.
            If CnnMain.TransBegined = False Then
                CnnMain.BeginTrans()
            End If
            Dim intRow2 As Integer
            intRow2 = GridX.FindRow("FName", 0, "SQLColumnName", False, True, True)
            strName = GridX.Item(intRow2, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
            If EditMode = OperateModeEnum.Add Then
                ' A new item takes its FID from GetDBKey on t_Item. A result of 0 means no id was
                ' obtained, and the save stops.
                ItemID = Val(EasyUser.GetDBKey("t_Item", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！"))
                If ItemID = 0 Then
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    Exit Function
                End If
            End If
            Try
                Dim strWriteThisField As String
                ' An Edit with UpdateType 0 replaces the record. First FViewableUsers (when
                ' RecordViewProtect is 2) and, for tree data, FNodeKey are read, so the reinsert
                ' keeps them; then both rows are deleted. In every other case the viewable-users
                ' value is the current UserID.
                If EditMode = OperateModeEnum.Edit AndAlso UpdateType = 0 Then
                    If RecordViewProtect = 2 Then strWriteThisField = CnnMain.GetSingleValue("Select isnull(FViewableUsers,'') from " & Me.SQLTableName & " Where FID=" & Me.ItemID)
                    ' The item is inserted again under its own node key; a moved item gets its new
                    ' key from UpdateNodeKey below.
                    If Me.DataStyle = 1 Then strNodeKey = CnnMain.GetSingleValue("Select FNodeKey from " & Me.SQLTableName & " Where FID=" & Me.ItemID)
                    CnnMain.Execute("Delete from t_Item Where FID=" & Me.ItemID)
                    CnnMain.Execute("Delete from " & Me.SQLTableName & " Where FID=" & Me.ItemID)
                Else
                    strWriteThisField = UserID
                End If
                ' Inserts write t_Item with FDetail 1, and write the class table with FID, FCode
                ' and the collected lists. The FCheck and FViewableUsers columns are added only
                ' when CheckActive is set or RecordViewProtect is 2.
                If EditMode = OperateModeEnum.Add Or UpdateType = 0 Then
                    Dim boolDisabled As Short, boolChecked As Short
                    boolDisabled = GridX.Item(GridX.FindRow("FDisabled", 0, "SQLColumnName", False, True, True), "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    If Me.CheckActive = True Then boolChecked = GridX.Item(GridX.FindRow("FCheck", 0, "SQLColumnName", False, True, True), "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    If Me.DataStyle = 0 Then
                        ' For flat data FFullName is just the name.
                        CnnMain.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled" & IIf(Me.CheckActive = True, ",FCheck", "") & IIf(RecordViewProtect = 2, ",FViewableUsers", "") & ")" & "Values('" & ItemClassID & "'," & ParentID & "," & ItemID & ",'" & EasyFC.SQLEncode(strCode) & "','" & EasyFC.SQLEncode(strName) & "','" & EasyFC.SQLEncode(strName) & "',1," & boolDisabled & IIf(Me.CheckActive = True, "," & boolChecked, "") & IIf(RecordViewProtect = 2, ",'" & strWriteThisField & "'", "") & ")")
                        CnnMain.Execute("Insert into " & Me.SQLTableName & "(FID,FCode" & strNames & IIf(RecordViewProtect = 2, ",FViewableUsers", "") & ")" & "Values(" & ItemID & ",'" & EasyFC.SQLEncode(strCode) & "'" & strValues & IIf(RecordViewProtect = 2, ",'" & strWriteThisField & "'", "") & ")")
                    Else
                        ' A new tree item under a parent takes the parent's FViewableUsers rather
                        ' than the current user.
                        If EditMode = OperateModeEnum.Add AndAlso RecordViewProtect = 2 AndAlso ParentID > 0 Then strWriteThisField = CnnMain.GetSingleValue("Select IsNull(FViewableUsers,'') from " & Me.SQLTableName & " Where FID=" & Me.ParentID)
                        ' FFullName joins the parent's full name and the item name with "\" when
                        ' there is a parent. Example: parent "A\B" and name "C" give "A\B\C"; with
                        ' ParentID 0 it is just "C".
                        CnnMain.Execute("Insert into t_Item(FItemClassID,FParentID,FNodeKey,FID,FCode,FName,FFullName,FDetail,FDisabled" & IIf(Me.CheckActive = True, ",FCheck", "") & IIf(RecordViewProtect = 2, ",FViewableUsers", "") & ")" & "Values('" & ItemClassID & "'," & ParentID & ",'" & strNodeKey & "'," & ItemID & ",'" & EasyFC.SQLEncode(strCode) & "','" & EasyFC.SQLEncode(strName) & "','" & EasyFC.SQLEncode(strParentFullName & IIf(ParentID > 0, "\", "") & strName) & "',1," & boolDisabled & IIf(Me.CheckActive = True, "," & boolChecked, "") & IIf(RecordViewProtect = 2, ",'" & strWriteThisField & "'", "") & ")")
                        CnnMain.Execute("Insert into " & Me.SQLTableName & "(FID,FCode,FNodeKey,FFullName" & strNames & IIf(RecordViewProtect = 2, ",FViewableUsers", "") & ")" & "Values(" & ItemID & ",'" & EasyFC.SQLEncode(strCode) & "','" & strNodeKey & "','" & EasyFC.SQLEncode(strParentFullName & IIf(ParentID > 0, "\", "") & strName) & "'" & strValues & IIf(RecordViewProtect = 2, ",'" & strWriteThisField & "'", "") & ")")
                    End If
                Else
                    ' Updates set the code, name and parent in t_Item and apply the SET list to
                    ' the class table. Tree data leaves FFullName to UpdateFullName below.
                    If Me.DataStyle = 0 Then
                        CnnMain.Execute("Update t_Item Set FCode='" & EasyFC.SQLEncode(strCode) & "',FName='" & EasyFC.SQLEncode(strName) & "',FFullName='" & EasyFC.SQLEncode(strName) & "',FParentID=" & ParentID & " Where FID=" & ItemID)
                        CnnMain.Execute("Update " & SQLTableName & " Set FCode='" & EasyFC.SQLEncode(strCode) & "'" & strSetKeyWord & " Where FID=" & ItemID)
                    Else
                        CnnMain.Execute("Update t_Item Set FCode='" & EasyFC.SQLEncode(strCode) & "',FName='" & EasyFC.SQLEncode(strName) & "',FParentID=" & ParentID & " Where FID=" & ItemID)
                        CnnMain.Execute("Update " & SQLTableName & " Set FCode='" & EasyFC.SQLEncode(strCode) & "'" & strSetKeyWord & " Where FID=" & ItemID)
                    End If
                End If
                ' For an edited tree item, a changed parent first runs UpdateNodeKey with the new
                ' parent's key. If that succeeds, or the parent did not change, a changed parent
                ' or name then runs UpdateFullName with the new path. Either returning False rolls
                ' back and returns False.
                If DataStyle = 1 And EditMode = OperateModeEnum.Edit Then
                    If GridX.ItemState(intParentIDRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.DataModified AndAlso UpdateNodeKey(SQLTableName, ItemID, strParentNodeKey, NodeKeyLength) = False Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                        If Not RowItemIDGrid Is Nothing Then
                            RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                        End If
                        Exit Function
                    Else
                        If GridX.ItemState(intParentIDRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.DataModified Or GridX.ItemState(intRow2, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.DataModified Then
                            If UpdateFullName(SQLTableName, ItemID, strParentFullName & IIf(ParentID > 0, "\", "") & strName) = False Then
                                CnnMain.RollbackTrans()
                                If GridX.Item(intRow, "DefaultValue", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动" Then
                                    GridX.Item(intRow, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "自动"
                                End If
                                If Not RowItemIDGrid Is Nothing Then
                                    RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                                End If
                                Exit Function
                            End If
                        End If
                    End If
                End If
                ' The after-save handler runs inside the open transaction, after the rows are
                ' written; setting Cancel rolls everything back.
                Dim AfterSaveArg As New EventHandler.BasicSaveEventArgs
                Dim AfterSaveEditor As New BasicDataEditor(Me)
                AfterSaveArg._DataEditor = AfterSaveEditor
                AfterSaveArg._ItemClassID = ItemClassID
                AfterSaveArg._ItemID = ItemID
                AfterSaveArg._ParentID = ParentID
                AfterSaveArg._EditMode = EditMode
                IEventHandler._BasicAfterSave(Me, AfterSaveArg)
                AfterSaveEditor = Nothing
                If AfterSaveArg.Cancel = False Then
                    ' Files are synced only for MultiField documents and images. New content
                    ' deletes the old server file and uploads under StoreFileName, and a cleared
                    ' name deletes the old file. Unchanged content with a kept name is left alone.
                    ' OriginalFileName then takes StoreFileName, so the next save compares against
                    ' it.
                    For GridRow = 0 To PropPage.TabPages.Count - 1
                        If TypeOf PropPage.TabPages(GridRow).Tag Is EasyGrid Then
                            With CType(PropPage.TabPages(GridRow).Tag, EasyGrid)
                                For intRowIndex = 0 To .Rows.Count - 1
                                    If .Item(intRowIndex, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = "文档" Then
                                        Dim objDocument As Easy.Win.Input.EasyDocument = .Cell(intRowIndex, "Value").Tag
                                        If objDocument.DB_StoreType = EasyDocument.StoreTypeEnum.MultiField Then
                                            If objDocument.StoreFileName <> "" Then
                                                If TypeOf objDocument.Value(True) Is System.Array Then
                                                    If objDocument.OriginalFileName <> "" Then
                                                        EasyFC.DeleteServerFile(CnnMain, objDocument.DB_ServerStorePath & "/" & System.IO.Path.GetFileName(objDocument.OriginalFileName))
                                                    End If
                                                    EasyFC.UploadServerFile(CnnMain, objDocument.Value(True), objDocument.DB_ServerStorePath & "/" & objDocument.StoreFileName)
                                                End If
                                            Else
                                                If objDocument.OriginalFileName <> "" Then
                                                    EasyFC.DeleteServerFile(CnnMain, objDocument.DB_ServerStorePath & "/" & System.IO.Path.GetFileName(objDocument.OriginalFileName))
                                                End If
                                            End If
                                            objDocument.OriginalFileName = objDocument.StoreFileName
                                        End If
                                    End If
                                Next
                            End With
                        Else
                            With CType(PropPage.TabPages(GridRow).Tag, EasyImage)
                                If .DB_StoreType = EasyImage.StoreTypeEnum.MultiField Then
                                    If .StoreFileName <> "" Then
                                        If Not .StoreFileData Is Nothing Then
                                            If .OriginalFileName <> "" Then
                                                EasyFC.DeleteServerFile(CnnMain, .DB_ServerStorePath & "/" & System.IO.Path.GetFileName(.OriginalFileName))
                                            End If
                                            EasyFC.UploadServerFile(CnnMain, .StoreFileData, .DB_ServerStorePath & "/" & .StoreFileName)
                                        End If
                                    Else
                                        If .OriginalFileName <> "" Then
                                            EasyFC.DeleteServerFile(CnnMain, .DB_ServerStorePath & "/" & System.IO.Path.GetFileName(.OriginalFileName))
                                        End If
                                    End If
                                    .OriginalFileName = .StoreFileName
                                    .DataModified = False
                                End If
                            End With
                        End If
                    Next
                    ' The commit comes after the uploads, so an exception thrown while uploading
                    ' reaches the Catch block and rolls back the database writes.
                    If CnnMain.TransBegined = True Then
                        CnnMain.CommitTrans()
                    End If
                    ' The FID row now holds the saved id, and the first tab's caption shows the
                    ' name.
                    GridX.Item(GridX.FindRow("FID", 0, "SQLColumnName", False, True, True), "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = ItemID
                    TabPage1.Tag = strName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.String1", "的属性")
                    TabPage1.Text = TabPage1.Tag
                    If EditMode = OperateModeEnum.Add Then
                        EasyUser.WriteOperateLog("新增" & ClassName & "：" & strName & "，内码：" & ItemID, 0)
                        If Not Me.RecLocateGrid Is Nothing Then
                            ' The new row becomes the list's current one, which later saves refresh.
                            Dim NewRow As Integer = Me.RecLocateGrid.RetrieveRow(Me.RecLocateGrid.Rows.Insert, SQLTableName & ".FID", ItemID).Index
                            ' The cursor moves only within data columns: a list never clicked has it on the
                            ' row-number column, so it is put on the first data column first.
                            If Me.RecLocateGrid.Col < 0 Then Me.RecLocateGrid.Col = 0
                            Me.RecLocateGrid.Row = NewRow
                        End If
                        ' After an add the form switches to Edit, so a second save updates this
                        ' record instead of inserting another.
                        EditMode = OperateModeEnum.Edit
                    Else
                        EasyUser.WriteOperateLog("修改" & ClassName & "：" & strName & "，内码：" & ItemID, 0)
                        ' The list's current row is retrieved again for this FID.
                        If Not Me.RecLocateGrid Is Nothing Then Me.RecLocateGrid.RetrieveRow(Me.RecLocateGrid.Row, SQLTableName & ".FID", ItemID)
                    End If
                    ' EditItemID records the saved id, and Save stays disabled until a further
                    ' change.
                    SaveData = True
                    EditItemID = ItemID
                    cmdSave.Enabled = False
                    ' Every Value cell returns to NotModified, so the next update's SET list and
                    ' the parent and name change checks see only later edits.
                    For GridRow = 0 To PropPage.TabPages.Count - 1
                        If TypeOf PropPage.TabPages(GridRow).Tag Is EasyGrid Then
                            With CType(PropPage.TabPages(GridRow).Tag, EasyGrid)
                                .AllowEditing = Me.Editable
                                For intRowIndex = 0 To .Rows.Count - 1
                                    .ItemState(intRowIndex, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NotModified
                                Next
                            End With
                        End If
                    Next
                Else
                    ' A cancel from the after-save handler rolls back the written rows and
                    ' restores the modify date; the method returns False.
                    If CnnMain.TransBegined = True Then
                        CnnMain.RollbackTrans()
                    End If
                    If Not RowItemIDGrid Is Nothing Then
                        RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                    End If
                End If
                AfterSaveArg = Nothing
                Exit Function
            Catch ex As Exception
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                If Not RowItemIDGrid Is Nothing Then
                    RowItemIDGrid.Item(intCount, "Value", EasyGrid.BufferNameEnum.PrimaryBuffer, True) = strOldCode
                End If
                MsgBox("保存记录失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Finally
                ' This runs on every exit from the Try, including the normal Exit Function, so no
                ' image parameters stay on the shared command.
                CnnMain.Command.Parameters.Clear()
            End Try
        End If
    End Function

End Class
