Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport

Partial Module ModFunctionLibs

    Public Sub DoCommandClass(ByVal dw As BillDataWindow, ByVal Command As C1.Win.C1Command.C1Command, ByVal CommandName As String, ByVal CommandClass As Short)
        Dim strCommandDefine As String
        Dim strTemplateID As String, strFullGrdKey As String, iPos As Short, sGrdName As String, sSrcField As String
        Dim Grd As EasyGrid
        Dim strKeyValue As String, iKeyPos As Short, sKeyField As String, iKeyID As Integer
        Dim strWhere As String, strRowFilter As String, strTemp As String
        Dim iDetailPairCount As Short, arrInitPara As Easy.Win.EasyWhere.InitParas, bInitBillInit As Boolean
        Dim sUpdateTableName As String, strStartRow As String
        Dim objInitValue As Object, objInitPara As Easy.Win.EasyWhere.InitPara, iInitParaType As Easy.Win.EasyWhere.InitParaType
        Dim objVal As Object, sFieldName As String, sMark As String
        Dim sSql As String, iID As Integer
        Dim sTableName As String
        Dim Grid As EasyGrid, sKeyColField As String, sBillSelFields As String, sTemp As String
        Dim strCustomFilter As String, sOrderField As String, strInitFilter As String
        Dim dt As DataTable
        Dim strCommandDefine2 As String, sBasicItemName As String, strValue As String, sValue As String, sKeyName As String
        Dim sFlagSetTemplateID As String, strWhereAdd As String, iTmp As Integer
        Dim DlgSetFlagDefine As frmSetFlag, DlgSetFlag As frmSetFlag, tmpDr As DataRow
        Dim dlgGetComment As frmGetComment, sCommentValue As String
        Dim Grx As EasyGrid, iRowKeyColpos As Integer, gd As EasyGrid, iSelRow As Integer
        Dim strReportID As String, iPair As Short, strOrderBy As String
        Dim strReportQueryID As String, iFilterQueryType As Short
        Dim ParaNames As Easy.Win.EasyWhere.ParameterCollection = Nothing
        Dim strPara As String, strField As String, objPara As Easy.Win.EasyWhere.Parameter
        Dim dr As DataRow, r As DataRow, r2 As DataRow
        Dim sList As String, sItem As String, iii As Integer
        Dim ss() As String, ss2() As String, j As Integer, ii As Integer, iii3 As Integer
        Dim DisplayText As String, DisplayText1 As String, DisplayText2 As String, DisplayText3 As String
        Dim strNotCond As String
        Dim sDesModelName As String, sTemplateID As String, iQueryType As Easy.Win.EasyWhere.QueryTypeEnum
        Dim sa As String, sb As String
        Dim i As Integer

        strCommandDefine = CnnMain.GetSingleValue("Select FCommandDefined from t_m_command Where FTemplateID='" & dw.TemplateID & "' And FCommandName='" & CommandName & "'")

        Select Case CommandClass
            Case 1 '打开设定的单据
                strTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                If strTemplateID = "" Then
                    strFullGrdKey = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                    If strFullGrdKey <> "" Then
                        iPos = InStr(strFullGrdKey, ".")
                        If iPos = 0 Then
                            strTemplateID = dw.BaseItemValue(strFullGrdKey)
                        Else
                            sGrdName = Strings.Left(strFullGrdKey, iPos - 1)
                            sSrcField = Mid(strFullGrdKey, iPos + 1)
                            Grd = dw.Grid(sGrdName)
                            If Grd IsNot Nothing Then
                                If Grd.Rows.Count > 0 Then
                                    strTemplateID = (Grd.Item(, sSrcField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                End If
                            Else
                                MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                If strTemplateID <> "" Then
                    strKeyValue = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                    If strKeyValue <> "" Then
                        If Strings.Left(LCase(strKeyValue), 7) <> "select " Then
                            iKeyPos = InStr(strKeyValue, ".")
                            If iKeyPos = 0 Then
                                iKeyID = CInt(dw.BaseItemValue(strKeyValue))
                            Else
                                sGrdName = Strings.Left(strKeyValue, iKeyPos - 1)
                                sKeyField = Mid(strKeyValue, iKeyPos + 1)
                                Grd = dw.Grid(sGrdName)
                                If Grd IsNot Nothing Then
                                    If Grd.Rows.Count > 0 Then
                                        iKeyID = CInt(Grd.Item(, sKeyField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    End If
                                Else
                                    MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                                    Exit Sub
                                End If
                            End If
                        Else
                            strKeyValue = EasyWhere.SetSysPara(SetRelReportInitFilter(strKeyValue, dw))
                            Try
                                iKeyID = CnnAccount.GetSingleValue(strKeyValue)
                            Catch ex As Exception
                                MsgBox("无效的内码存储对象数据源语句，错误信息：" & ex.Message)
                                Exit Sub
                            End Try
                        End If
                        If iKeyID = 0 Then
                            MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                            Exit Sub
                        End If
                    End If
                    strWhere = EasyFC.GetSubString(strCommandDefine, vbTab, 5)
                    If strWhere <> "" Then
                        strWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strWhere, dw))
                    End If
                    strRowFilter = EasyFC.GetSubString(strCommandDefine, vbTab, 6)
                    If strRowFilter <> "" Then
                        strRowFilter = EasyWhere.SetSysPara(SetRelReportInitFilter(strRowFilter, dw))
                    End If
                    If iKeyID > 0 Then
                        ShowBill(strTemplateID, , _
                            IIf(EasyFC.GetSubString(strCommandDefine, vbTab, 8) = "1", OperateModeEnum.Edit, OperateModeEnum.Brow), iKeyID, , _
                            strWhere, strRowFilter, , , True)
                    Else
                        ShowBill(strTemplateID, , OperateModeEnum.Brow, 0, , _
                           strWhere, strRowFilter, , , True)
                    End If
                    If EasyFC.GetSubString(strCommandDefine, vbTab, 7) = "1" Then
                        dw.RefreshData()
                    End If
                End If

            Case 2 '转单
                strTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                If strTemplateID <> "" Then
                    iDetailPairCount = CShort(EasyFC.GetSubString(strCommandDefine, vbTab, 2))
                    arrInitPara = New Easy.Win.EasyWhere.InitParas
                    bInitBillInit = (EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 3) = "1")
                    If bInitBillInit Then
                        sUpdateTableName = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & strTemplateID & "'")
                    End If
                    For i = 1 To iDetailPairCount * 2 Step 2
                        strStartRow = EasyFC.GetSubString(strCommandDefine, vbTab, i + 3)
                        If LCase(Strings.Left(strStartRow, 7)) = "select " Then
                            objInitValue = CnnAccount.GetDataTable(SetRelReportInitFilter(EasyWhere.SetSysPara(strStartRow), dw))
                            iInitParaType = Easy.Win.EasyWhere.InitParaType.Grid
                        Else
                            iPos = InStr(strStartRow, ".")
                            If iPos = 0 Then
                                objVal = dw(strStartRow)
                                If objVal IsNot Nothing Then
                                    objInitValue = objVal.Value
                                Else
                                    objInitValue = strStartRow
                                End If
                            Else
                                sGrdName = Strings.Left(strStartRow, iPos - 1)
                                sSrcField = Mid(strStartRow, iPos + 1)
                                Grd = dw.Grid(sGrdName)
                                If Grd IsNot Nothing Then
                                    If Grd.Rows.Count > 0 Then
                                        objInitValue = (Grd.Item(, sSrcField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    Else
                                        MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                                End If
                            End If
                            iInitParaType = Easy.Win.EasyWhere.InitParaType.BaseField
                        End If
                        objInitPara = New Easy.Win.EasyWhere.InitPara(EasyFC.GetSubString(strCommandDefine, vbTab, i + 2), objInitValue, iInitParaType)
                        arrInitPara.Add(objInitPara)

                        If bInitBillInit Then
                            sFieldName = EasyFC.GetSubString(strCommandDefine, vbTab, i + 2)
                            iPos = InStr(sFieldName, ".")
                            If iPos = 0 Then
                                sMark = EasyFC.GetMark(CnnMain.GetSingleValue("Select FDataType from t_m_ctl_base Where FTemplateID='" & strTemplateID & "' And FFieldName='" & sFieldName & "'"))
                                strWhere = strWhere & IIf(strWhere <> "", " And ", "") & sUpdateTableName & "." & sFieldName & "=" & sMark & EasyFC.SQLEncode(Convert.ToString(objInitValue)) & sMark
                            End If
                        End If
                    Next
                    strRowFilter = EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 5)
                    If strRowFilter <> "" Then
                        strRowFilter = EasyWhere.SetSysPara(SetRelReportInitFilter(strRowFilter, dw))
                        If strWhere <> "" Then
                            strWhere = strWhere & " And " & strRowFilter
                        End If
                    End If
                    strTemp = EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 6)
                    If strTemp <> "" Then
                        strTemp = EasyWhere.SetSysPara(SetRelReportInitFilter(strTemp, dw))
                    End If

                    If bInitBillInit Then
                        sSql = ModBillList.GetBillBaseSQL(strTemplateID, False, Nothing)
                        If strWhere <> "" Then
                            sSql = sSql & IIf(EasyWhere.FindSQLWhere(sSql) > 0, " And ", " Where ") & strWhere
                        End If
                        sSql = "Select top 1 FBillID from (" & sSql & ") a"
                        iID = CnnAccount.GetSingleValue(sSql)
                        If iID > 0 Then
                            ShowBill(strTemplateID, , OperateModeEnum.Brow, iID, , _
                                strRowFilter, strTemp, , , True)
                        Else
                            ShowBill(strTemplateID, , OperateModeEnum.Add, , , _
                                strRowFilter, strTemp, , , True, arrInitPara)
                        End If
                    Else
                        ShowBill(strTemplateID, , OperateModeEnum.Add, , , _
                            strRowFilter, strTemp, , , True, arrInitPara)
                    End If

                    If EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 4) = "1" Then
                        dw.RefreshData()
                    End If
                End If

            Case 3 '浏览设定的内码项目
                strTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                If strTemplateID = "" Then
                    strFullGrdKey = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                    iPos = InStr(strFullGrdKey, ".")
                    If iPos = 0 Then
                        strTemplateID = dw.BaseItemValue(strFullGrdKey)
                    Else
                        sGrdName = Strings.Left(strFullGrdKey, iPos - 1)
                        sSrcField = Mid(strFullGrdKey, iPos + 1)
                        Grd = dw.Grid(sGrdName)
                        If Grd IsNot Nothing Then
                            If Grd.Rows.Count > 0 Then
                                strTemplateID = (Grd.Item(, sSrcField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                            End If
                        Else
                            MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                        End If
                    End If
                End If
                If strTemplateID <> "" Then
                    strKeyValue = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                    If Strings.Left(LCase(strKeyValue), 7) <> "select " Then
                        iKeyPos = InStr(strKeyValue, ".")
                        If iKeyPos = 0 Then
                            iKeyID = CInt(dw.BaseItemValue(strKeyValue))
                        Else
                            sGrdName = Strings.Left(strKeyValue, iKeyPos - 1)
                            sSrcField = Mid(strKeyValue, iKeyPos + 1)
                            Grd = dw.Grid(sGrdName)
                            If Grd IsNot Nothing Then
                                If Grd.Rows.Count > 0 Then
                                    iKeyID = CInt(Grd.Item(, sSrcField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                End If
                            Else
                                MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                            End If
                        End If
                    Else
                        strKeyValue = EasyWhere.SetSysPara(SetRelReportInitFilter(strKeyValue, dw))
                        Try
                            iKeyID = CnnAccount.GetSingleValue(strKeyValue)
                        Catch ex As Exception
                            MsgBox("无效的内码存储对象数据源语句，错误信息：" & ex.Message)
                            Exit Sub
                        End Try
                    End If
                    If iKeyID > 0 Then
                        If EasyFC.GetSubString(strCommandDefine, vbTab, 4) <> "" OrElse EasyFC.GetSubString(strCommandDefine, vbTab, 5) = "1" Then
                            EasyBase.BasicItemShow(strTemplateID, iKeyID, EasyFC.GetSubString(strCommandDefine, vbTab, 4), _
                                                Val(EasyFC.GetSubString(strCommandDefine, vbTab, 6)) = 1, Win.EasyBase.FormShowConstants.vbModal, Nothing)
                        Else
                            EasyBase.BasicItemEdit(strTemplateID, iKeyID, Nothing, True)
                        End If
                        If EasyFC.GetSubString(strCommandDefine, vbTab, 8) = "1" Then
                            dw.RefreshData()
                        End If
                    Else
                        MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                    End If
                End If
            Case 4 '新增设定的内码项目
                strTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                If strTemplateID <> "" Then
                    iDetailPairCount = CShort(EasyFC.GetSubString(strCommandDefine, vbTab, 2))
                    arrInitPara = New Easy.Win.EasyWhere.InitParas
                    bInitBillInit = (EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 3) = "1")
                    If bInitBillInit Then
                        sTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & strTemplateID & "'")
                    End If
                    For i = 1 To iDetailPairCount * 2 Step 2
                        strStartRow = EasyFC.GetSubString(strCommandDefine, vbTab, i + 3)

                        iPos = InStr(strStartRow, ".")
                        If iPos = 0 Then
                            objInitValue = dw.BaseItemValue(strStartRow)
                        Else
                            sGrdName = Strings.Left(strStartRow, iPos - 1)
                            sSrcField = Mid(strStartRow, iPos + 1)
                            Grd = dw.Grid(sGrdName)
                            If Grd IsNot Nothing Then
                                If Grd.Rows.Count > 0 Then
                                    objInitValue = (Grd.Item(, sSrcField, EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                Else
                                    MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                                    Exit Sub
                                End If
                            Else
                                MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                            End If
                        End If
                        objInitPara = New Easy.Win.EasyWhere.InitPara(EasyFC.GetSubString(strCommandDefine, vbTab, i + 2), objInitValue)
                        arrInitPara.Add(objInitPara)

                        If bInitBillInit Then
                            sFieldName = EasyFC.GetSubString(strCommandDefine, vbTab, i + 2)
                            iPos = InStr(sFieldName, ".")
                            If iPos = 0 Then
                                strValue = "'"

                                strWhere = strWhere & IIf(strWhere <> "", " And ", "") & sTableName & "." & sFieldName & "=" & strValue & EasyFC.SQLEncode(Convert.ToString(objInitValue)) & strValue
                            End If
                        End If
                    Next
                    If bInitBillInit Then
                        iID = CnnAccount.GetSingleValue("Select top 1 FID from " & sTableName & IIf(strWhere <> "", " Where " & strWhere, ""))
                        If iID > 0 Then
                            EasyBase.BasicItemEdit(strTemplateID, iID, Nothing, False)
                        Else
                            EasyBase.BasicItemAdd(strTemplateID, 0, Nothing, arrInitPara)
                        End If
                    Else
                        EasyBase.BasicItemAdd(strTemplateID, 0, Nothing, arrInitPara)
                    End If


                    If EasyFC.GetSubString(strCommandDefine, vbTab, iDetailPairCount * 2 + 4) = "1" Then
                        dw.RefreshData()
                    End If
                End If

            Case 5 '选择明细数据行
                Grid = dw.Grid(EasyFC.GetSubString(strCommandDefine, vbTab, 11))
                strWhere = EasyFC.GetSubString(strCommandDefine, vbTab, 4)
                If strWhere <> "" Then
                    strWhere = ModDW.SetDynFilter(dw, Nothing, strWhere)
                End If
                If EasyFC.GetSubString(strCommandDefine, vbTab, 9) = "1" Then
                    sKeyColField = EasyFC.GetSubString(strCommandDefine, vbTab, 10)
                    sBillSelFields = EasyFC.GetSubString(strCommandDefine, vbTab, 16)
                    sTemp = ""
                    For i = 0 To Grid.Rows.Count - 1
                        If CStr(Grid.Item(i, sBillSelFields, EasyGrid.BufferNameEnum.PrimaryBuffer, True)) <> "" Then
                            sTemp = sTemp & IIf(sTemp <> "", ",", "") & "'" & EasyFC.SQLEncode(CStr(Grid.Item(i, sBillSelFields, EasyGrid.BufferNameEnum.PrimaryBuffer, True))) & "'"
                        End If
                    Next
                    If sTemp <> "" Then
                        sTemp = sKeyColField & " Not In (" & sTemp & ")"
                        If strWhere <> "" Then
                            strWhere = strWhere & " And " & sTemp
                        Else
                            strWhere = sTemp
                        End If
                    End If
                End If
                strCustomFilter = EasyFC.GetSubString(strCommandDefine, vbTab, 5)
                If strCustomFilter <> "" Then
                    strCustomFilter = ModDW.SetDynFilter(dw, Nothing, strCustomFilter)
                End If
                sOrderField = EasyFC.GetSubString(strCommandDefine, vbTab, 6)
                If sOrderField <> "" Then
                    sOrderField = ModDW.SetDynFilter(dw, Nothing, sOrderField)
                End If
                strInitFilter = EasyFC.GetSubString(strCommandDefine, vbTab, 7)
                If strInitFilter <> "" Then
                    strInitFilter = ModDW.SetDynFilter(dw, Nothing, strInitFilter)
                End If
                Select Case Val(EasyFC.GetSubString(strCommandDefine, vbTab, 1))
                    Case 1
                        dt = ModBillList.SelCustomData(EasyFC.GetSubString(strCommandDefine, vbTab, 2), strWhere, strCustomFilter, sOrderField, strInitFilter, EasyFC.GetSubString(strCommandDefine, vbTab, 8) <> "0", RetrieveAfterOpenEnum.NotShowFilterDialog)
                    Case 0
                        dt = ModBillList.SelCustomData(EasyFC.GetSubString(strCommandDefine, vbTab, 2), Easy.Win.EasyWhere.QueryTypeEnum.CustomQuery, strWhere, strCustomFilter, sOrderField, strInitFilter, EasyFC.GetSubString(strCommandDefine, vbTab, 8) <> "0", RetrieveAfterOpenEnum.NotShowFilterDialog)
                    Case 3
                        dt = EasyBase.BaseSelect(CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.GetSubString(strCommandDefine, vbTab, 2) & "'"), _
                                strWhere, strCustomFilter, EasyFC.GetSubString(strCommandDefine, vbTab, 8) <> "0", , True)
                    Case 4
                        dt = ModBillList.SelBill(EasyFC.GetSubString(strCommandDefine, vbTab, 2), strWhere, strCustomFilter, EasyFC.GetSubString(strCommandDefine, vbTab, 8) <> "0")
                    Case 5
                        dt = ModBillList.SelBillDetail(EasyFC.GetSubString(strCommandDefine, vbTab, 2), GetGridID(EasyFC.GetSubString(strCommandDefine, vbTab, 2), EasyFC.GetSubString(strCommandDefine, vbTab, 3)), _
                                strWhere, strCustomFilter, EasyFC.GetSubString(strCommandDefine, vbTab, 8) <> "0")
                End Select

                If dt IsNot Nothing Then
                    FillGrid(dw, Grid, dt, EasyFC.GetSubString(strCommandDefine, vbTab, 12), True, EasyFC.GetSubString(strCommandDefine, vbTab, 13) = "1", _
                                EasyFC.GetSubString(strCommandDefine, vbTab, 14) = "1", False, EasyFC.GetSubString(strCommandDefine, vbTab, 15) <> "0")
                End If

            Case 6 '执行SQL语句
                strCommandDefine2 = CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & dw.TemplateID & "' And FCommandName='" & CommandName & "'")
                If EasyFC.GetSubString(strCommandDefine, vbTab, 1) = "1" AndAlso Not BatchProcessing AndAlso MsgBox("确定进行【" & strCommandDefine2 & "】操作？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                    Exit Sub
                End If
                Try
                    sBasicItemName = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                    strValue = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                    sValue = EasyFC.GetSubString(strCommandDefine, vbTab, 4)
                    sKeyName = EasyFC.GetSubString(strCommandDefine, vbTab, 5)
                    sFlagSetTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 7)
                    strWhereAdd = ""
                    If sBasicItemName <> "" Then
                        iTmp = InStr(sBasicItemName, ".")
                    ElseIf strValue <> "" Then
                        iTmp = InStr(strValue, ".")
                    ElseIf sValue <> "" Then
                        iTmp = InStr(sValue, ".")
                    ElseIf sKeyName <> "" Then
                        iTmp = InStr(sKeyName, ".")
                    End If
                    If iTmp = 0 Then
                        If sFlagSetTemplateID <> "" Then
                            DlgSetFlagDefine = New frmSetFlag
                            tmpDr = CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & sFlagSetTemplateID & "'")
                            DlgSetFlagDefine.Width = tmpDr("FWidth")
                            DlgSetFlagDefine.Height = tmpDr("FHeight")
                            DlgSetFlagDefine.Text = strCommandDefine2
                            DlgSetFlagDefine.TemplateID = sFlagSetTemplateID
                            DlgSetFlagDefine.KeyFieldName = "FBillID"
                            DlgSetFlagDefine.KeyValue = dw.CurDataID
                            DlgSetFlagDefine.FlagCommentSaveField = sKeyName
                            If DlgSetFlagDefine.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                DlgSetFlagDefine.Dispose()
                                DlgSetFlagDefine = Nothing
                                Exit Sub
                            End If
                        End If
                        If sBasicItemName <> "" Then
                            strWhereAdd = sBasicItemName & "=1"
                        End If
                        If strValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & strValue & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "'"
                        End If
                        If sValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & sValue & "=getdate()"
                        End If
                        If sKeyName <> "" Then
                            If sFlagSetTemplateID = "" Then
                                dlgGetComment = New frmGetComment
                                dlgGetComment.Text = strCommandDefine2
                                dlgGetComment.Label1.Text = CnnMain.GetSingleValue("Select case when FDescript<>'' then FDescript else FLabelText end from t_m_ctl_base Where FTemplateID='" & dw.TemplateID & "' And FFieldName='" & sKeyName & "'")
                                If dlgGetComment.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    sCommentValue = dlgGetComment.TextBox1.Text
                                    dlgGetComment.Dispose()
                                    dlgGetComment = Nothing
                                Else
                                    dlgGetComment.Dispose()
                                    dlgGetComment = Nothing
                                    Exit Sub
                                End If
                            Else
                                sCommentValue = DlgSetFlagDefine.txtComment.Text
                            End If
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & sKeyName & "='" & EasyFC.SQLEncode(sCommentValue) & "'"
                        End If
                        If sFlagSetTemplateID <> "" Then
                            DlgSetFlagDefine.Dispose()
                            DlgSetFlagDefine = Nothing
                        End If
                        If strWhereAdd <> "" Then
                            strWhereAdd = "Update " & dw.UpdateTableName & " set " & strWhereAdd & " Where FBillID=" & dw.CurDataID

                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(strWhereAdd)
                                CnnMain.CommitTrans()
                                dw.RefreshData()
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End If
                    Else
                        If sBasicItemName <> "" Then
                            sSql = Strings.Left(sBasicItemName, iTmp - 1)
                        ElseIf strValue <> "" Then
                            sSql = Strings.Left(strValue, iTmp - 1)
                        ElseIf sValue <> "" Then
                            sSql = Strings.Left(sValue, iTmp - 1)
                        ElseIf sKeyName <> "" Then
                            sSql = Strings.Left(sKeyName, iTmp - 1)
                        End If
                        Grx = dw.Grid(sSql)
                        If sFlagSetTemplateID <> "" Then
                            iRowKeyColpos = Grx.Cols.IndexOf("FRowKey", False)
                            If iRowKeyColpos = -1 Then
                                MsgBox("启用表格置标记自定义界面模板，表格必须拥有字段名为FRowKey的关键字段！")
                                Exit Sub
                            End If
                            DlgSetFlag = New frmSetFlag
                            tmpDr = CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & sFlagSetTemplateID & "'")
                            DlgSetFlag.Width = tmpDr("FWidth")
                            DlgSetFlag.Height = tmpDr("FHeight")
                            DlgSetFlag.Text = strCommandDefine2
                            DlgSetFlag.TemplateID = sFlagSetTemplateID
                            DlgSetFlag.KeyFieldName = "FRowKey"
                            DlgSetFlag.KeyValue = Grx.Item(Grx.Row, iRowKeyColpos, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                            '传入标记注释字段
                            DlgSetFlag.FlagCommentSaveField = sKeyName
                            If DlgSetFlag.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                DlgSetFlag.Dispose()
                                DlgSetFlag = Nothing
                                Exit Sub
                            End If
                        End If
                        If sBasicItemName <> "" Then
                            strWhereAdd = Mid(sBasicItemName, iTmp + 1) & "=1"
                        End If
                        If strValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(strValue, iTmp + 1) & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName()) & "'"
                        End If
                        If sValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(sValue, iTmp + 1) & "=getdate()"
                        End If
                        If sKeyName <> "" Then
                            If sFlagSetTemplateID = "" Then
                                dlgGetComment = New frmGetComment
                                dlgGetComment.Text = strCommandDefine2
                                dlgGetComment.Label1.Text = CnnMain.GetSingleValue("Select case when b.FDescript<>'' then b.FDescript else b.FCaption end from t_m_ctl_grid a inner join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID Where a.FTemplateID='" & dw.TemplateID & "' And a.FUpdateTableName='" & sSql & "' And b.FFieldName='" & Mid(sKeyName, iTmp + 1) & "'") & ":"
                                If dlgGetComment.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    sCommentValue = dlgGetComment.TextBox1.Text
                                    dlgGetComment.Dispose()
                                    dlgGetComment = Nothing
                                Else
                                    dlgGetComment.Dispose()
                                    dlgGetComment = Nothing
                                    Exit Sub
                                End If
                            Else
                                sCommentValue = DlgSetFlag.txtComment.Text
                            End If
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(sKeyName, iTmp + 1) & "='" & EasyFC.SQLEncode(sCommentValue) & "'"
                        End If
                        CnnMain.BeginTrans()
                        If sFlagSetTemplateID <> "" Then
                            DlgSetFlag.Dispose()
                            DlgSetFlag = Nothing
                        End If
                        If strWhereAdd <> "" Then
                            strWhereAdd = "Update " & sSql & " set " & strWhereAdd
                            Try
                                gd = Grx
                                If gd.SelectionMode = SelectionModeEnum.ListBox Then
                                    For iSelRow = 0 To gd.Rows.Count - 1
                                        If gd.Rows(iSelRow).Selected Then
                                            CnnMain.Execute(strWhereAdd & " Where FBillID=" & dw.CurDataID & " And FOrder=" & gd.Item(iSelRow, "FOrder", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            gd.RetrieveRow(iSelRow, sSql & ".FBillID," & sSql & ".FOrder")
                                        End If
                                    Next
                                Else
                                    CnnMain.Execute(strWhereAdd & " Where FBillID=" & dw.CurDataID & " And FOrder=" & gd.Item(gd.Row, "FOrder", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    gd.RetrieveRow(gd.Row, sSql & ".FBillID," & sSql & ".FOrder")
                                End If
                                gd = Nothing
                                CnnMain.CommitTrans()
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End If
                    End If

                    ExecuteSucceed = True
                Catch ex As Exception
                    MsgBox("命令类执行错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            Case 7 '执行SQL语句(去除标记)
                strCommandDefine2 = CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & dw.TemplateID & "' And FCommandName='" & CommandName & "'")
                If EasyFC.GetSubString(strCommandDefine, vbTab, 1) = "1" AndAlso Not BatchProcessing AndAlso MsgBox("确定进行【" & strCommandDefine2 & "】操作？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                    Exit Sub
                End If
                Try
                    sBasicItemName = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                    strValue = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                    sValue = EasyFC.GetSubString(strCommandDefine, vbTab, 4)
                    sKeyName = EasyFC.GetSubString(strCommandDefine, vbTab, 5)
                    strWhereAdd = ""
                    If sBasicItemName <> "" Then
                        iTmp = InStr(sBasicItemName, ".")
                    ElseIf strValue <> "" Then
                        iTmp = InStr(strValue, ".")
                    ElseIf sValue <> "" Then
                        iTmp = InStr(sValue, ".")
                    ElseIf sKeyName <> "" Then
                        iTmp = InStr(sKeyName, ".")
                    End If
                    If iTmp = 0 Then
                        If sBasicItemName <> "" Then
                            strWhereAdd = sBasicItemName & "=0"
                        End If
                        If strValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & strValue & "=''"
                        End If
                        If sValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & sValue & "=null"
                        End If
                        If sKeyName <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & sKeyName & "=''"
                        End If
                        If strWhereAdd <> "" Then
                            strWhereAdd = "Update " & dw.UpdateTableName & " set " & strWhereAdd & " Where FBillID=" & dw.CurDataID

                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(strWhereAdd)
                                CnnMain.CommitTrans()
                                dw.RefreshData()
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End If
                    Else
                        If sBasicItemName <> "" Then
                            strTemp = Strings.Left(sBasicItemName, iTmp - 1)
                        ElseIf strValue <> "" Then
                            strTemp = Strings.Left(strValue, iTmp - 1)
                        ElseIf sValue <> "" Then
                            strTemp = Strings.Left(sValue, iTmp - 1)
                        ElseIf sKeyName <> "" Then
                            strTemp = Strings.Left(sKeyName, iTmp - 1)
                        End If
                        If sBasicItemName <> "" Then
                            strWhereAdd = Mid(sBasicItemName, iTmp + 1) & "=0"
                        End If
                        If strValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(strValue, iTmp + 1) & "=''"
                        End If
                        If sValue <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(sValue, iTmp + 1) & "=null"
                        End If
                        If sKeyName <> "" Then
                            strWhereAdd = strWhereAdd & IIf(strWhereAdd <> "", ",", "") & Mid(sKeyName, iTmp + 1) & "=''"
                        End If
                        If strWhereAdd <> "" Then
                            strWhereAdd = "Update " & strTemp & " set " & strWhereAdd
                            CnnMain.BeginTrans()
                            Try
                                gd = dw.Grid(strTemp)
                                If gd.SelectionMode = SelectionModeEnum.ListBox Then
                                    For iSelRow = 0 To gd.Rows.Count - 1
                                        If gd.Rows(iSelRow).Selected Then
                                            CnnMain.Execute(strWhereAdd & " Where FBillID=" & dw.CurDataID & " And FOrder=" & gd.Item(iSelRow, "FOrder", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                            gd.RetrieveRow(iSelRow, strTemp & ".FBillID," & strTemp & ".FOrder")
                                        End If
                                    Next
                                Else
                                    CnnMain.Execute(strWhereAdd & " Where FBillID=" & dw.CurDataID & " And FOrder=" & gd.Item(gd.Row, "FOrder", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                                    gd.RetrieveRow(gd.Row, strTemp & ".FBillID," & strTemp & ".FOrder")
                                End If
                                gd = Nothing
                                CnnMain.CommitTrans()
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End If
                    End If

                    ExecuteSucceed = True
                Catch ex As Exception
                    MsgBox("命令类执行错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            Case 8 '打开设定的报表
                strReportID = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                iPair = CShort(Val(EasyFC.GetSubString(strCommandDefine, vbTab, 2)))
                strInitFilter = EasyFC.GetSubString(strCommandDefine, vbTab, iPair * 2 + 3)
                strOrderBy = EasyFC.GetSubString(strCommandDefine, vbTab, iPair * 2 + 4)
                If iPair > 0 Then
                    If CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & strReportID & "'") = 0 Then
                        If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field where FQueryID='" & strReportID & "' And FQueryType=0") > 0 Then
                            strReportQueryID = strReportID
                            iFilterQueryType = 0
                        Else
                            strReportQueryID = Trim(CnnMain.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & strReportID & "'"))
                            iFilterQueryType = 1
                        End If
                        If strReportQueryID <> "" Then
                            ParaNames = New Easy.Win.EasyWhere.ParameterCollection
                            EasyWhere.SetInitParameter(strReportQueryID, iFilterQueryType, ParaNames)
                        End If
                    Else
                        ParaNames = New Easy.Win.EasyWhere.ParameterCollection
                        EasyWhere.SetInitParameter(strReportID, ParameterTypeEnum.Report, ParaNames)
                        strReportQueryID = strReportID
                        iFilterQueryType = 0
                    End If
                    If ParaNames IsNot Nothing Then
                        For i = 1 To iPair * 2 Step 2
                            strPara = Trim(EasyFC.GetSubString(strCommandDefine, vbTab, i + 2))
                            strField = Trim(EasyFC.GetSubString(strCommandDefine, vbTab, i + 3))
                            If strField <> "" Then
                                If ParaNames.IndexOf(strPara) >= 0 Then
                                    objPara = ParaNames(strPara)
                                    strField = EasyWhere.GetSysVariableValue(SetRelReportInitFilter(strField, dw), True, objPara.DataType)
                                    strValue = strValue & strField
                                    dr = CnnMain.GetSingleRow("Select FOperator,FSourceString,FFilterField,FSrcField,FDisplayField from t_r_sql_para_field Where FQueryID='" & strReportQueryID & "' And FQueryType=" & iFilterQueryType & " And FParaName='" & strPara & "'")
                                    If dr IsNot Nothing Then
                                        Select Case objPara.DataType
                                            Case EasyFC.FieldType.Date
                                                If InStr(strField, " ") > 0 OrElse InStr(strField, ",") > 0 Then
                                                    strField = Format(CDate(strField), "yyyy-MM-dd HH:mm:ss")
                                                    If Strings.Right(strField, 8) = "00:00:00" Then
                                                        strField = Strings.Left(strField, 10)
                                                    End If
                                                End If
                                        End Select
                                        If Trim(dr("FSourceString")) = "" Then
                                            objPara.InputValue = strField
                                            objPara.Value = strField
                                            objPara.Descript = strField
                                        ElseIf UCase(Strings.Left(Trim(dr("FSourceString")), 5)) = "LIST:" Then
                                            If EasyFC.GetSubStringN(EasyFC.GetSubString(Mid(Trim(dr("FSourceString")), 6), "|", 1), ";") = 2 Then
                                                objPara.InputValue = strField
                                                objPara.Value = objPara.InputValue
                                                objPara.Descript = objPara.InputValue
                                                sList = Mid(Trim(dr("FSourceString")), 6)
                                                For iii = 1 To EasyFC.GetSubStringN(sList, "|")
                                                    sItem = EasyFC.GetSubString(sList, "|", iii)
                                                    If EasyFC.GetSubString(sItem, ";", 2) = objPara.InputValue Then
                                                        objPara.Value = EasyFC.GetSubString(sItem, ";", 1)
                                                        Exit For
                                                    End If
                                                Next
                                            Else
                                                objPara.InputValue = strField
                                                objPara.Value = objPara.InputValue
                                                objPara.Descript = objPara.InputValue
                                            End If
                                        Else
                                            If InStrRev(UCase(dr("FSourceString")), " ORDER ") <> 0 Then
                                                DisplayText3 = Strings.Left(dr("FSourceString"), InStrRev(UCase(dr("FSourceString")), " ORDER "))
                                            Else
                                                DisplayText3 = dr("FSourceString")
                                            End If
                                            objPara.InputValue = strField
                                            If InStr(dr("FOperator"), "包括") = 0 Then
                                                DisplayText1 = "select a.* from (" & DisplayText3 & ") a Where " & dr("FFilterField") & "='" & EasyFC.SQLEncode(objPara.InputValue) & "'"
                                                r = CnnMain.GetSingleRow(DisplayText1)
                                                If r IsNot Nothing Then
                                                    objPara.Value = r.Item(dr("FSrcField"))
                                                    ss = Split(dr("FDisplayField"), "+")
                                                    DisplayText2 = ""
                                                    For j = 0 To ss.Length - 1
                                                        If Trim(ss(j)) <> "" AndAlso r.Table.Columns.IndexOf(ss(j)) >= 0 Then
                                                            DisplayText2 = DisplayText2 & r.Item(ss(j))
                                                        Else
                                                            DisplayText2 = DisplayText2 & ss(j)
                                                        End If
                                                    Next
                                                    objPara.Descript = DisplayText2
                                                End If
                                            Else
                                                For ii = 1 To EasyFC.GetSubStringN(objPara.InputValue, ",")
                                                    DisplayText = "select a.* from (" & DisplayText3 & ") a Where " & dr("FFilterField") & "='" & EasyFC.SQLEncode(EasyFC.GetSubString(objPara.InputValue, ",", ii)) & "'"
                                                    r2 = CnnMain.GetSingleRow(DisplayText)
                                                    If r2 IsNot Nothing Then
                                                        objPara.Value = objPara.Value & IIf(objPara.Value <> "", ",", "") & r2.Item(dr("FSrcField"))
                                                        ss2 = Split(dr("FDisplayField"), "+")
                                                        DisplayText1 = ""
                                                        For iii3 = 0 To ss2.Length - 1
                                                            If Trim(ss2(iii3)) <> "" AndAlso r2.Table.Columns.IndexOf(ss2(iii3)) >= 0 Then
                                                                DisplayText1 = DisplayText1 & r2.Item(ss2(iii3))
                                                            Else
                                                                DisplayText1 = DisplayText1 & ss2(iii3)
                                                            End If
                                                        Next
                                                        objPara.Descript = objPara.Descript & IIf(objPara.Descript <> "", ",", "") & DisplayText1
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    If Strings.Left(strPara, 1) <> "@" AndAlso CStr(objPara.Value) <> "" Then
                                        sMark = EasyFC.GetMark(objPara.DataType)
                                        strNotCond = strNotCond & IIf(strNotCond <> "", " And ", "") & strPara & GetOperater(objPara.[Operator]) & sMark & objPara.Value & sMark
                                    End If
                                End If
                            End If
                        Next
                        If ParaNames.IndexOf("@CustomFilter") >= 0 Then
                            ParaNames("@CustomFilter").Value = strNotCond
                        End If
                    End If
                End If
                If strInitFilter <> "" Then
                    strInitFilter = SetRelReportInitFilter(strInitFilter, dw)
                    strValue = strValue & strInitFilter
                End If
                If strOrderBy <> "" Then
                    strOrderBy = SetRelReportInitFilter(strOrderBy, dw)
                End If
                If strValue <> "" Then
                    EasyReport.ShowReport(strReportID, Easy.Win.EasyReport.FormShowConstants.vbNormal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.AutoProcess, Nothing, Nothing, strInitFilter, strOrderBy, ParaNames)
                Else
                    EasyReport.ShowReport(strReportID, Easy.Win.EasyReport.FormShowConstants.vbNormal)
                End If

            Case 11 '打开设定模板的单据列表
                sDesModelName = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                If sDesModelName = "" Then sDesModelName = "列表"
                strWhere = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                If strWhere <> "" Then
                    strWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strWhere, dw))
                End If
                ModBillList.BillList(FormShowConstants.vbModal, Nothing, EasyFC.GetSubString(strCommandDefine, vbTab, 1), strWhere, sDesModelName, RetrieveAfterOpenEnum.NotShowFilterDialog)
                If EasyFC.GetSubString(strCommandDefine, vbTab, 4) = "1" Then
                    dw.RefreshData()
                End If
            Case 12 '打开设定模板的自定义数据列表
                sDesModelName = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                If sDesModelName = "" Then sDesModelName = Nothing
                strInitFilter = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                If strInitFilter <> "" Then
                    strInitFilter = EasyWhere.SetSysPara(SetRelReportInitFilter(strInitFilter, dw))
                End If
                strCustomFilter = EasyFC.GetSubString(strCommandDefine, vbTab, 4)
                If strCustomFilter <> "" Then
                    strCustomFilter = EasyWhere.SetSysPara(SetRelReportInitFilter(strCustomFilter, dw))
                End If
                ModBillList.CustomDataList(FormShowConstants.vbModal, Nothing, EasyFC.GetSubString(strCommandDefine, vbTab, 1), strInitFilter, strCustomFilter, sDesModelName, RetrieveAfterOpenEnum.NotShowFilterDialog)
                If EasyFC.GetSubString(strCommandDefine, vbTab, 5) = "1" Then
                    dw.RefreshData()
                End If
            Case 16 '显示单据关联数据
                iQueryType = IIf(EasyFC.GetSubString(strCommandDefine, vbTab, 1) = "1", Easy.Win.EasyWhere.QueryTypeEnum.Basic, Easy.Win.EasyWhere.QueryTypeEnum.BillBase)
                sTemplateID = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                If sTemplateID = "" Then
                    sTemplateID = dw.TemplateID
                End If
                Dim sRowKeyName As String
                sRowKeyName = EasyFC.GetSubString(strCommandDefine, vbTab, 3)
                If sRowKeyName = "" Then
                    sRowKeyName = "FBillID"
                End If
                Dim objRefer As Object
                objRefer = dw(sRowKeyName)
                If objRefer IsNot Nothing Then
                    If objRefer.Tag Is Nothing OrElse objRefer.Tag.IsDisposed Then
                        objRefer.Tag = EasyReport.ShowRelationData(iQueryType, sTemplateID, _
                                objRefer.Value, dw.ParentForm, dw, sRowKeyName)
                    Else
                        objRefer.Tag.Activate()
                    End If
                End If
            Case 17 '导入数据
                ImportData(dw.TemplateID)

            Case 18 '执行导入命令
                ImportData(dw.TemplateID, strCommandDefine)
            Case 19 '导入明细数据
                Dim DlgImportGridData As New frmImportGridData
                DlgImportGridData.dw = dw
                DlgImportGridData.GridName = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                DlgImportGridData.chkAppend.Checked = EasyFC.GetSubString(strCommandDefine, vbTab, 2) <> "0"
                DlgImportGridData.chkClear.Checked = EasyFC.GetSubString(strCommandDefine, vbTab, 3) <> "0"
                DlgImportGridData.chkUpdate.Checked = EasyFC.GetSubString(strCommandDefine, vbTab, 4) = "1"

                DlgImportGridData.ShowDialog()

                DlgImportGridData.Dispose()
                DlgImportGridData = Nothing

            Case 13 '系统调用
                sa = EasyFC.GetSubString(strCommandDefine, vbTab, 1)
                If IO.File.Exists(sa) Then
                    sb = EasyFC.GetSubString(strCommandDefine, vbTab, 2)
                    Process.Start(sa, EasyWhere.SetSysPara(sb))
                End If

        End Select

    End Sub

End Module
