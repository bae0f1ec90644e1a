' Fetches the matching record for a combo-style editor on the DataWindow and pushes that record's
' value into the editor. The original comment ties this to moving focus with the arrow keys.
' GetBaseItemData first asks the host for extra fixed and temporary filters through the
' BaseItemSetDynamicFilter event and adds the editor's own attach filters. It then lets
' GetSrcDataStyle choose one of four query routes. Each route compares the first row's ValueField
' with the editor's current Value and raises BaseItemBeforeValueChanged so the host can cancel
' before the value is assigned. The Basic and BillBase routes also use the shared ComboDataChanged
' and _RaiseEvent fields to decide whether EasyBaseItem_ValueChanged must be called by hand.
Imports C1.Win.C1Command
Imports Easy.Win.Input
Imports Easy.Win.Input.Enum
Imports Easy.Win.EasyType
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport
Imports System.Drawing.Printing

Partial Public Class DataWindow
    Inherits UserControl


    ''' <summary>
    ''' sender is typed Object, so every DB_, Value and Text member used below is resolved late at
    ''' run time. It must be the editor whose data is being refreshed.
    ''' </summary>
    Private Sub GetBaseItemData(ByVal sender As Object)
        '******************************************************************************************************************************
        '按FOcus方向键时，ComboBox取数据值
        Dim DWWhere As BaseItemSetDynamicFilterEventArgs
        Dim DBPWFilter As String
        Dim DBPWFilter2 As String
        Dim DBTFilter2 As String
        Dim DefSQL As String
        Dim TmpDS As DataTable

        DWWhere = New BaseItemSetDynamicFilterEventArgs
        DWWhere._ComboBox = sender
        DWWhere._SrcTable = sender.DB_SrcTable
        ' The event name falls back to the bound field name when the control has no Name.
        DWWhere._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        RaiseEvent BaseItemSetDynamicFilter(Me, DWWhere)

        ' Each host-supplied filter is wrapped in parentheses so that an Or inside it cannot bind
        ' to conditions joined after it. An empty filter stays empty.
        DBPWFilter2 = IIf(DWWhere.DynamicFixedFilter <> "", "(" & DWWhere.DynamicFixedFilter & ")", "")
        DBTFilter2 = IIf(DWWhere.DynamicTempFilter <> "", "(" & DWWhere.DynamicTempFilter & ")", "")
        DWWhere = Nothing
        If sender.DB_DynFixedAttachFilter <> "" Then
            ' Attach filters are joined with And only when something is already there. For
            ' example, host filter A=1 and attach result B=2 give (A=1) And B=2, while an empty
            ' host filter gives just B=2.
            DBPWFilter2 = DBPWFilter2 & IIf(DBPWFilter2 <> "", " And ", "") & SetDynFilter(Me, Nothing, sender.DB_DynFixedAttachFilter)
        End If
        If sender.DB_DynTempAttachFilter <> "" Then
            DBTFilter2 = DBTFilter2 & IIf(DBTFilter2 <> "", " And ", "") & SetDynFilter(Me, Nothing, sender.DB_DynTempAttachFilter)
        End If
        Try
            ' DefSQL and DBPWFilter start unassigned and are used afterwards as the base SQL and
            ' the configured fixed filter, so this call is relied on to fill them. A return value
            ' outside the four cases below does nothing.
            Select Case ModFunctionLibs.GetSrcDataStyle(sender.DB_SrcTable, sender.DB_AttachFilter, DefSQL, DBPWFilter)
                Case Win.EasyWhere.QueryTypeEnum.Basic
                    ' Cleared before the query, so only a change flagged between here and the
                    ' checks below forces the update path.
                    ComboDataChanged = False
                    ' The configured filter and the host filter are joined with And only when both
                    ' are non-empty. The same rule applies to the temporary filters, and the
                    ' editor's current Text is passed to the query as well.
                    TmpDS = EasyBase.BaseSelect(sender.DB_SrcTable, DBPWFilter & IIf(DBPWFilter <> "" And DBPWFilter2 <> "", " And ", "") & DBPWFilter2, sender.DB_TempAttachFilter & IIf(sender.DB_TempAttachFilter <> "" And DBTFilter2 <> "", " And ", "") & DBTFilter2, , sender.Text)
                    If TmpDS IsNot Nothing AndAlso TmpDS.Rows.Count > 0 Then
                        ' Update when the first row's value differs, or when ComboDataChanged was
                        ' set even though the value is the same.
                        If sender.Value <> TmpDS.Rows(0).Item(sender.ValueField) Or ComboDataChanged Then
                            Dim BaseEvent As New BaseItemBeforeValueChangedEventArgs
                            BaseEvent._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
                            BaseEvent._Editor = sender
                            BaseEvent.NewValue = TmpDS.Rows(0).Item(sender.ValueField)
                            RaiseEvent BaseItemBeforeValueChanged(sender, BaseEvent)
                            If Not BaseEvent.Cancel Then
                                ' _RaiseEvent is cleared just before the assignment. If it is
                                ' still False afterwards while ComboDataChanged is set, the normal
                                ' value-changed handling did not run, so it is invoked directly
                                ' with identical old and new values.
                                _RaiseEvent = False
                                sender.Value = TmpDS.Rows(0).Item(sender.ValueField)
                                If ComboDataChanged And Not _RaiseEvent Then
                                    Dim ChangedEvent As New Input.ValueChangedEventArgs(sender.Value, sender.Value)
                                    EasyBaseItem_ValueChanged(sender, ChangedEvent)
                                    ChangedEvent = Nothing
                                End If
                            End If
                            BaseEvent = Nothing
                        End If
                        ' Editing is started whenever a result table came back, whether the value
                        ' changed, stayed the same or was cancelled.
                        sender.StartEditing()
                        TmpDS.Dispose()
                        TmpDS = Nothing
                    End If
                    ' When the data was flagged as changed, the editor is marked as not loaded.
                    If ComboDataChanged Then sender.DataLoaded = False
                Case Win.EasyWhere.QueryTypeEnum.BillBase
                    ComboDataChanged = False
                    ' Same flow as the Basic route, except the query runs on DefSQL through
                    ' SelBill instead of the source table, and the editor's Text is not passed.
                    TmpDS = SelBill(DefSQL, DBPWFilter & IIf(DBPWFilter <> "" And DBPWFilter2 <> "", " And ", "") & DBPWFilter2, sender.DB_TempAttachFilter & IIf(sender.DB_TempAttachFilter <> "" And DBTFilter2 <> "", " And ", "") & DBTFilter2, False)
                    If TmpDS IsNot Nothing Then
                        If sender.Value <> TmpDS.Rows(0).Item(sender.ValueField) Or ComboDataChanged Then
                            Dim BaseEvent As New BaseItemBeforeValueChangedEventArgs
                            BaseEvent._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
                            BaseEvent._Editor = sender
                            BaseEvent.NewValue = TmpDS.Rows(0).Item(sender.ValueField)
                            RaiseEvent BaseItemBeforeValueChanged(sender, BaseEvent)
                            If Not BaseEvent.Cancel Then
                                _RaiseEvent = False
                                sender.Value = TmpDS.Rows(0).Item(sender.ValueField)
                                If ComboDataChanged And Not _RaiseEvent Then
                                    Dim ChangedEvent As New Input.ValueChangedEventArgs(sender.Value, sender.Value)
                                    EasyBaseItem_ValueChanged(sender, ChangedEvent)
                                    ChangedEvent = Nothing
                                End If
                            End If
                            BaseEvent = Nothing
                        End If
                        sender.StartEditing()
                        TmpDS.Dispose()
                        TmpDS = Nothing
                    End If
                    If ComboDataChanged Then sender.DataLoaded = False
                Case Win.EasyWhere.QueryTypeEnum.BillDetail
                    ' For bill details, DefSQL holds two tab-separated parts, given to
                    ' SelBillDetail as its first and second arguments. This route and the custom
                    ' one skip the ComboDataChanged handling and update only on a real value
                    ' difference.
                    TmpDS = SelBillDetail(GetSubString(DefSQL, vbTab, 1), GetSubString(DefSQL, vbTab, 2), DBPWFilter & IIf(DBPWFilter <> "" And DBPWFilter2 <> "", " And ", "") & DBPWFilter2, sender.DB_TempAttachFilter & IIf(sender.DB_TempAttachFilter <> "" And DBTFilter2 <> "", " And ", "") & DBTFilter2, True)
                    If TmpDS IsNot Nothing Then
                        If sender.Value <> TmpDS.Rows(0).Item(sender.ValueField) Then      '窗体上控件Value值不等于查询数据集中值时
                            Dim BaseEvent As New BaseItemBeforeValueChangedEventArgs
                            BaseEvent._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
                            BaseEvent._Editor = sender
                            BaseEvent.NewValue = TmpDS.Rows(0).Item(sender.ValueField)
                            RaiseEvent BaseItemBeforeValueChanged(sender, BaseEvent)
                            If Not BaseEvent.Cancel Then
                                sender.Value = TmpDS.Rows(0).Item(sender.ValueField)  '更新窗体控件上值
                            End If
                            BaseEvent = Nothing
                        End If
                        sender.StartEditing()
                        TmpDS.Dispose()
                        TmpDS = Nothing
                    End If
                    '如果Combobox 定义定义在CustomQuery上
                Case Win.EasyWhere.QueryTypeEnum.CustomQuery
                    ' The custom query route runs DefSQL through SelCustomData with the same
                    ' combined fixed and temporary filters.
                    TmpDS = ModBillList.SelCustomData(DefSQL, DBPWFilter & IIf(DBPWFilter <> "" And DBPWFilter2 <> "", " And ", "") & DBPWFilter2, sender.DB_TempAttachFilter & IIf(sender.DB_TempAttachFilter <> "" And DBTFilter2 <> "", " And ", "") & DBTFilter2)
                    If TmpDS IsNot Nothing Then
                        If sender.Value <> TmpDS.Rows(0).Item(sender.ValueField) Then
                            Dim BaseEvent As New BaseItemBeforeValueChangedEventArgs
                            BaseEvent._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
                            BaseEvent._Editor = sender
                            BaseEvent.NewValue = TmpDS.Rows(0).Item(sender.ValueField)
                            RaiseEvent BaseItemBeforeValueChanged(sender, BaseEvent)
                            If Not BaseEvent.Cancel Then
                                sender.Value = TmpDS.Rows(0).Item(sender.ValueField)
                            End If
                            BaseEvent = Nothing
                        End If
                        sender.StartEditing()
                        TmpDS.Dispose()
                        TmpDS = Nothing
                    End If
            End Select
        Catch ex As Exception
            ' Any failure in a query or in a host event handler is reported in a message box with
            ' a localized title and not rethrown. Any value already assigned before the failure
            ' stays in the editor.
            MsgBox("调用查询模块出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try


    End Sub


End Class
