Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyBase.ModMain

Partial Module ModBillList

    ''' <summary>
    ''' Shows a modal list of bills for a template and returns the form's ReturnDt. It returns
    ''' Nothing when view rights are refused or no t_m_form row exists. The list SQL, columns,
    ''' related-bill commands and the cmdNew text are all built from the template definition before
    ''' the dialog opens.
    ''' </summary>
    Public Function SelBill(ByVal TemplateID As String, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal MultiSel As Boolean = False) As DataTable
        If Not EasyUser.CheckEnabledBillView(TemplateID, True, 0) Then
            Return Nothing
        End If
        ' The quote-doubled ID goes into every SQL literal. The raw TemplateID is used for form
        ' properties and for the keys of saved settings.
        Dim SQLTemplateID As String = Replace(TemplateID, "'", "''")
        Dim Dr As DataRow = CnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName,FSourceString,FFixedAttachFilter,FMultiData from t_m_form where FTemplateID='" & SQLTemplateID & "'")
        If Dr Is Nothing Then
            MsgBox("指定单据不存在！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If
        Dim frmSelBill As New frmSelBill()
        frmSelBill.TemplateID = TemplateID
        frmSelBill.SourceString = RemoveImageColumns(TemplateID, CStr(Dr("FSourceString")), Nothing)
        ' For FMultiData forms the rows are limited to FBillType equal to this template.
        ' WithSQLWhere records that a Where now exists, so later conditions are joined with And.
        If CBool(Dr("FMultiData")) Then
            frmSelBill.SourceString = frmSelBill.SourceString & " Where " & Trim(CStr(Dr("FUpdateTableName"))) & ".FBillType='" & SQLTemplateID & "'"
            frmSelBill.WithSQLWhere = True
        End If
        '固定附加条件过滤
        If FixedAttachFilter <> "" Then
            If frmSelBill.WithSQLWhere Then
                frmSelBill.SourceString = frmSelBill.SourceString & " And (" & FixedAttachFilter & ")"
            Else
                frmSelBill.SourceString = frmSelBill.SourceString & " Where (" & FixedAttachFilter & ")"
                frmSelBill.WithSQLWhere = True
            End If
        End If
        '快速过滤代表的附加过滤条件
        If Dr("FFixedAttachFilter") <> "" Then
            ' The form's own fixed filter has system parameters substituted by SetSysPara before
            ' it is appended.
            If frmSelBill.WithSQLWhere Then
                frmSelBill.SourceString = frmSelBill.SourceString & " And (" & EasyWhere.SetSysPara(CStr(Dr("FFixedAttachFilter"))) & ")"
            Else
                frmSelBill.SourceString = frmSelBill.SourceString & " Where (" & EasyWhere.SetSysPara(CStr(Dr("FFixedAttachFilter"))) & ")"
                frmSelBill.WithSQLWhere = True
            End If
        End If

        frmSelBill.FastFilter1.QueryID = TemplateID
        frmSelBill.FastFilter1.InitFastFilter()
        ' The grid source is copied here. The fast filter and TempAttachFilter below go only into
        ' Grid.SourceString, while frmSelBill.SourceString keeps just the fixed conditions.
        ' GridWithWhere therefore tracks the grid's Where separately.
        frmSelBill.Grid.SourceString = frmSelBill.SourceString
        Dim GridWithWhere As Boolean = frmSelBill.WithSQLWhere
        If Not frmSelBill.FastFilter1.Parameters Is Nothing Then
            ' GetValues must run before EasyWhere.WhereString is read, because the fast-filter
            ' condition is taken from that shared value.
            frmSelBill.FastFilter1.GetValues()
            If EasyWhere.WhereString <> "" Then
                frmSelBill.Grid.SourceString = frmSelBill.Grid.SourceString & IIf(GridWithWhere, " And ", " Where ") & "(" & EasyWhere.WhereString & ")"
                GridWithWhere = True
            End If
        End If

        frmSelBill.Grid.UpdateTableName = CStr(Dr("FUpdateTableName"))
        ' Without a temporary filter there is nothing extra to show, so cmdMore is hidden.
        If TempAttachFilter <> "" Then
            frmSelBill.Grid.SourceString = frmSelBill.Grid.SourceString & IIf(GridWithWhere, " And ", " Where ") & "(" & TempAttachFilter & ")"
        Else
            frmSelBill.cmdMore.Visible = False
        End If

        frmSelBill.Text = CStr(Dr("FTemplateName"))
        frmSelBill.lblDataName.Text = CStr(Dr("FTemplateName"))

        ' The caption is FDescript, or else FLabelText with one trailing full-width or ASCII colon
        ' removed, or else FFieldName; for example, "Qty:" becomes "Qty". FDisplayField replaces
        ' FFieldName when it is set, and the bound field stays in FSQLFieldName. Type 7 fields are
        ' left out, and rows come in on-screen order by FTop, then FLeft.
        Dim SQLStr As String = "Select FCtlClass,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end,FColumnInfo,FFieldName=case isnull(FDisplayField,'') when '' then FFieldName else FDisplayField end,FFieldName as FSQLFieldName,FDataType,FVisible,FUpdate,isnull(FSrcTable,'') as FSrcTable,isnull(FSrcField,'') as FSrcField,FFieldName,FProtect,FViewableUsers from t_m_ctl_base where FTemplateID='" & SQLTemplateID & "' And FFieldName<>'' And FDataType<>7 Order by FTop,FLeft,FVisible desc"
        Dim DrV As DataTable = CnnMain.GetDataTable(SQLStr)
        Dim objC1CommandHolder As C1.Win.C1Command.C1Command
        Dim objC1CommandLink As C1.Win.C1Command.C1CommandLink
        ' Dr is reused as the loop row because the form row's values were already copied. It is
        ' reassigned again for the command lookup.
        For Each Dr In DrV.Rows
            Dim C As EasyGrid.Column = frmSelBill.Grid.Cols.Add
            C.FieldName = CStr(Dr("FFieldName"))
            Select Case Dr("FDataType")
                Case 2 '实数（浮点）
                    C.Caption = CStr(Dr("FCaption"))
                    ' Float fields shown through a ComboBox keep the default column type and
                    ' alignment.
                    If Dr("FCtlClass") <> "ComboBox" Then
                        C.FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                        C.TextAlign = EasyGrid.Column.AlignEnum.Right
                    End If
                Case 3 '日期
                    C.Caption = CStr(Dr("FCaption"))
                    C.FieldType = EasyGrid.Column.FieldTypeEnum.Date
                Case 4 'Boolean
                    ' A Boolean column whose caption fell back to the field name takes FColumnInfo
                    ' as its caption instead.
                    C.Caption = CStr(IIf(Dr("FCaption") = Dr("FFieldName"), Dr("FColumnInfo"), Dr("FCaption")))
                    C.FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
                    C.TextAlign = EasyGrid.Column.AlignEnum.Center
                Case Else
                    C.Caption = CStr(Dr("FCaption"))
            End Select
            ' For protected fields, Visible2 holds whether the current user appears in
            ' FViewableUsers. The column is visible only when FVisible and that check are both
            ' true.
            If CBool(Dr("FProtect")) Then
                C.Visible2 = EasyUser.CheckEnabled(Dr("FViewableUsers"), 0)
                C.Visible = CBool(Dr("FVisible") And C.Visible2)
            Else
                C.Visible = CBool(Dr("FVisible"))
            End If
            C = Nothing

            ' Only fields taken from another table whose source field is FBillID get a
            ' related-bill command.
            If Trim(CStr(Dr("FSrcTable"))) <> "" Then
                '查找是否是单据字段，如果是，生成单据关联
                Select Case LCase(Dr("FSrcField"))
                    Case "fbillid"
                        '1.找到条件表达式
                        Dim Filter As String = CStr(CnnMain.GetSingleValue("Select isnull(FAttachFilter,'') as FAttachFilter from t_m_ctl_base Where FTemplateID='" & SQLTemplateID & "' And FFieldName='" & Replace(CStr(Dr("FSQLFieldName")), "'", "''") & "'"))
                        ' The target bill type is read from an FBillType condition in the field's
                        ' FAttachFilter. If there is none, it is the template whose update table
                        ' is FSrcTable. If neither is found, no command is added.
                        Dim strBillID As String = Easy.Win.EasyBase.ModBase.GetFilterValueFromSQLWhere(Filter, "FBillType")
                        If strBillID = "" Then
                            strBillID = CStr(CnnMain.GetSingleValue("Select FTemplateID from t_m_form Where FUpdateTableName='" & Replace(CStr(Dr("FSrcTable")), "'", "''") & "'"))
                        End If
                        If strBillID <> "" Then
                            objC1CommandHolder = New C1.Win.C1Command.C1Command()
                            objC1CommandHolder.Text = CStr(CnnMain.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & Replace(strBillID, "'", "''") & "'"))
                            objC1CommandHolder.UserData = Dr("FSQLFieldName")
                            ' Each command carries the field name in UserData and "Bill:" plus the
                            ' target template ID in Category. It is linked under cmdRelationBill,
                            ' which becomes visible.
                            objC1CommandHolder.Category = "Bill:" & strBillID
                            frmSelBill.C1CommandHolder1.Commands.Add(objC1CommandHolder)

                            objC1CommandLink = New C1.Win.C1Command.C1CommandLink(objC1CommandHolder)
                            frmSelBill.cmdRelationBill.CommandLinks.Add(objC1CommandLink)
                            frmSelBill.cmdRelationBill.Visible = True
                        End If
                End Select
            End If
        Next
        DrV = Nothing

        ' Outside the default language, the texts are joined from t_LanguageData with keys of the
        ' form "t_m_Command.<template>.cmdNew.FCommandText" and the matching FMenuText key.
        If EasyUser.IsDefaultLanguage Then
            SQLStr = "Select * from t_m_Command Where FTemplateID='" & SQLTemplateID & "' And FCommandName='cmdNew'"
        Else
            Dim SQLLanguage As String = Replace(EasyUser.Language, "'", "''")
            SQLStr = "Select a.*,isnull(l.FText,'') as FCommandText_l,isnull(l1.FText,'') as FMenuText_l from t_m_Command a left outer join t_LanguageData l on 't_m_Command." & SQLTemplateID & ".'+FCommandName+'.FCommandText'=l.FKey And l.FLanguageName='" & SQLLanguage & "' left outer join t_LanguageData l1 on 't_m_Command." & SQLTemplateID & ".'+FCommandName+'.FMenuText'=l1.FKey And l1.FLanguageName='" & SQLLanguage & "' Where a.FTemplateID='" & SQLTemplateID & "' And FCommandName='cmdNew' Order by a.FIndex"
        End If
        Dr = CnnMain.GetSingleRow(SQLStr)
        If Not (Dr Is Nothing) Then
            ' When cmdNew is not in use, the button is hidden and a delimiter is set on
            ' mniOpenBill.
            If CBool(Dr("FUsed")) Then
                If EasyUser.IsDefaultLanguage Then
                    frmSelBill.cmdNew.Text = CStr(Dr("FCommandText"))
                    frmSelBill.mniNew.Text = CStr(Dr("FMenuText"))
                Else
                    ' A translation replaces the designed text only when it is non-empty.
                    If Dr("FCommandText_l") <> "" Then
                        frmSelBill.cmdNew.Text = CStr(Dr("FCommandText_l"))
                    End If
                    If Dr("FMenuText_l") <> "" Then
                        frmSelBill.mniNew.Text = CStr(Dr("FMenuText_l"))
                    End If
                End If
            Else
                frmSelBill.cmdNew.Visible = False
                frmSelBill.mniOpenBill.Delimiter = True
            End If
        End If

        ' Definitions are read through CnnMain, but the bill rows are retrieved through
        ' CnnAccount.
        frmSelBill.Grid.Connection = CnnAccount
        frmSelBill.Grid.Retrieve()
        frmSelBill.Grid.AutoSizeCols(False)
        ' Saved grid settings are read after AutoSizeCols, under a key made from the template ID.
        EasyUser.ReadGridSetting(frmSelBill.Grid, "MiriBex-" & TemplateID & "-BillList")

        frmSelBill.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & CStr(frmSelBill.Grid.Rows.Count) & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")

        frmSelBill.MultiSel = MultiSel
        If MultiSel Then
            frmSelBill.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Else
            frmSelBill.cmdSelAll.Visible = False
            frmSelBill.tlbSelect.Delimiter = True
        End If

        ' The stored value is "width,height"; "800,600" gives Width 800 and Height 600. An empty
        ' value keeps the designed size.
        Dim CStr1 As String = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-SelBillList", "")
        If CStr1 <> "" Then
            frmSelBill.Width = CInt(Val(EasyFC.GetSubString(CStr1, ",", 1)))
            frmSelBill.Height = CInt(Val(EasyFC.GetSubString(CStr1, ",", 2)))
        End If
        frmSelBill.WindowState = CInt(EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-SelBillListWindowState", 0))
        ' ShowDialog blocks until the form closes, so ReturnDt is read only after the user has
        ' finished. The form is disposed after that read.
        frmSelBill.ShowDialog()

        SelBill = frmSelBill.ReturnDt
        frmSelBill.Dispose()
        frmSelBill = Nothing
    End Function


    ''' <summary>
    ''' Works like SelBill for one detail grid, chosen by DetailID as FGridID. Multi-select is on by
    ''' default. There is no fast filter or related-bill command, and it returns Nothing when rights
    ''' are refused or the grid row is missing.
    ''' </summary>
    Public Function SelBillDetail(ByVal TemplateID As String, Optional ByVal DetailID As Integer = 0, Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal TempAttachFilter As String = Nothing, Optional ByVal MultiSel As Boolean = True) As DataTable
        If Not EasyUser.CheckEnabledBillView(TemplateID, True, 0) Then
            Return Nothing
        End If
        Dim SQLTemplateID As String = Replace(TemplateID, "'", "''")
        Dim SQLStr As String = "Select a.FTemplateName,b.FUpdateTableName,b.FSourceString,b.FDescript from t_m_form a,t_m_ctl_grid b where a.FTemplateID='" & SQLTemplateID & "' And a.FTemplateID=b.FTemplateID And b.FGridID=" & CStr(DetailID)
        Dim Dr As DataRow = CnnMain.GetSingleRow(SQLStr)
        If Dr Is Nothing Then
            MsgBox("指定子表不存在！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If
        Dim frmSelBillDetail As New frmSelBillDetail()
        frmSelBillDetail.TemplateID = TemplateID
        frmSelBillDetail.DetailID = DetailID
        frmSelBillDetail.MultiSel = MultiSel
        ' The grid source is cut at its own Where before RemoveImageColumns is applied. Because of
        ' this, the fixed filter below opens a new Where.
        frmSelBillDetail.SourceString = RemoveImageColumns(TemplateID, DetailID, Left(CStr(Dr("FSourceString")), EasyWhere.FindSQLWhere(CStr(Dr("FSourceString")))))
        '固定附加条件过滤
        If FixedAttachFilter <> "" Then
            frmSelBillDetail.SourceString = frmSelBillDetail.SourceString & " Where (" & FixedAttachFilter & ")"
            frmSelBillDetail.WithSQLWhere = True
        End If

        frmSelBillDetail.Grid.UpdateTableName = CStr(Dr("FUpdateTableName"))
        frmSelBillDetail.Grid.SourceString = frmSelBillDetail.SourceString
        If TempAttachFilter <> "" Then
            frmSelBillDetail.Grid.SourceString = frmSelBillDetail.Grid.SourceString & IIf(frmSelBillDetail.WithSQLWhere, " And ", " Where ") & "(" & TempAttachFilter & ")"
        Else
            frmSelBillDetail.cmdMore.Visible = False
        End If

        ' The title is the template name plus the grid description, or the localized default text
        ' when the description is blank.
        frmSelBillDetail.Text = Dr("FTemplateName") & "-" & IIf(Trim(CStr(Dr("FDescript"))) = "", EasyUser.GetLanguageText("Bill.Module.ModBillList.String1", "明细"), Trim(CStr(Dr("FDescript"))))
        frmSelBillDetail.lblDataName.Text = Dr("FTemplateName") & "-" & IIf(Trim(CStr(Dr("FDescript"))) = "", EasyUser.GetLanguageText("Bill.Module.ModBillList.String1", "明细"), Trim(CStr(Dr("FDescript"))))

        Dim StrArr(4) As String
        ' The caption is FCaption, or else FDescript, or else FFieldName. Field types 6 and 7 are
        ' excluded.
        StrArr(0) = "Select FCaption=case FCaption when '' then case FDescript when '' then FFieldName else FDescript end else FCaption end,FFieldName,FFieldType,FVisible,FUpdate,isnull(FSrcTable,'') as FSrcTable,isnull(FSrcField,'') as FSrcField,FProtect,FViewableUsers from t_m_ctl_gridcol where FTemplateID='"
        StrArr(1) = SQLTemplateID
        StrArr(2) = "' And FGridID="
        StrArr(3) = CStr(DetailID)
        StrArr(4) = " And FFieldName<>'' And FFieldType<>6 And FFieldType<>7 Order by FIndex"
        SQLStr = String.Concat(StrArr)

        Dim DrV As DataTable = CnnMain.GetDataTable(SQLStr)
        For Each Dr In DrV.Rows
            Dim C As EasyGrid.Column = frmSelBillDetail.Grid.Cols.Add
            C.Caption = CStr(Dr("FCaption"))
            C.FieldName = CStr(Dr("FFieldName"))
            ' FFieldType is cast straight to FieldTypeEnum. Only the alignment depends on types 2
            ' and 4.
            C.FieldType = CType(CInt(Dr("FFieldType")), EasyGrid.Column.FieldTypeEnum)

            Select Case Dr("FFieldType")
                Case 2 '实数（浮点）
                    C.TextAlign = EasyGrid.Column.AlignEnum.Right
                Case 4 'Boolean
                    C.TextAlign = EasyGrid.Column.AlignEnum.Center
            End Select

            If CBool(Dr("FProtect")) Then
                C.Visible2 = EasyUser.CheckEnabled(Dr("FViewableUsers"), 0)
                C.Visible = CBool(Dr("FVisible") And C.Visible2)
            Else
                C.Visible = CBool(Dr("FVisible"))
            End If
            C = Nothing
        Next
        DrV = Nothing

        frmSelBillDetail.Grid.Connection = CnnAccount
        frmSelBillDetail.Grid.Retrieve()
        frmSelBillDetail.Grid.AutoSizeCols(False)
        EasyUser.ReadGridSetting(frmSelBillDetail.Grid, "MiriBex-" & TemplateID & "-SelBillDetailList")

        frmSelBillDetail.stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & CStr(frmSelBillDetail.Grid.Rows.Count) & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")

        frmSelBillDetail.MultiSel = MultiSel
        If MultiSel Then
            frmSelBillDetail.Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Else
            frmSelBillDetail.cmdSelAll.Visible = False
            frmSelBillDetail.tlbSelect.Delimiter = True
        End If
        ' The size and window state are restored under keys for the detail list, separate from
        ' those used by SelBill.
        Dim CStr1 As String = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-SelBillDetailList", "")
        If CStr1 <> "" Then
            frmSelBillDetail.Width = CInt(Val(EasyFC.GetSubString(CStr1, ",", 1)))
            frmSelBillDetail.Height = CInt(Val(EasyFC.GetSubString(CStr1, ",", 2)))
        End If
        frmSelBillDetail.WindowState = CInt(EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-SelBillDetailListWindowState", 0))
        frmSelBillDetail.ShowDialog()

        SelBillDetail = frmSelBillDetail.ReturnDt
        frmSelBillDetail.Dispose()
        frmSelBillDetail = Nothing
    End Function

End Module
