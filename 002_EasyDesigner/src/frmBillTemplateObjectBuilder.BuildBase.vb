' Builds one designer control for a single column of the table the design form updates, then drops
' it onto the form's active container. A metadata row for the column comes from one of three
' sources, chosen by DesignForm.TemplateClass and GetTableNameType. The control type comes from a
' fixed list of system column names first, and otherwise from the row's source table and data
' type. Labels, border and data type are applied next, and for TemplateClass 1 the stored edit,
' visibility and default settings. The control is returned, or Nothing when no metadata row
' matches.
Imports System.Data.SqlClient
Imports Easy.Win
Imports Easy.Win.DB
Imports Easy.Win.Input

Partial Public Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Untyped Function, so it returns Object; callers get the late-bound Easy control or Nothing.
    ''' </summary>
    Private Function BuildBaseOBj(ByVal FieldName As String)
        Dim strSql As String
        Dim dr As DataRow
        ' Table and column names have single quotes doubled before concatenation. In this branch,
        ' wrapping the inner lookup in Val(... & "") turns a missing or null FTableID into 0, so
        ' the outer query still parses and simply returns no row.
        If DesignForm.TemplateClass = 0 AndAlso GetTableNameType(DesignForm.UpdateTableName) = 3 Then
            strSql = "Select * from t_CustomTableField Where FTableID=" & Val(Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "' And FSystemID=0") & "") & " And FSQLColumnName='" & Replace(FieldName, "'", "''") & "'"
        ElseIf DesignForm.TemplateClass = 0 AndAlso GetTableNameType(DesignForm.UpdateTableName) <> 1 Then
            ' Reached only for TemplateClass 0 when GetTableNameType returns neither 3 nor 1. The
            ' column metadata is read from t_m_DBField, keyed by the FTableID registered in
            ' t_m_DBTable.
            strSql = "Select * from t_m_DBField Where FTableID=" & Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "'") & " And FSQLColumnName='" & Replace(FieldName, "'", "''") & "'"
        Else
            ' Used for every TemplateClass other than 0, and for TemplateClass 0 when the type is
            ' 1. Properties come from t_ItemPropDesc, joined through t_ItemClass on the SQL table
            ' name.
            strSql = "Select b.* from t_ItemClass a Inner Join t_ItemPropDesc b on a.FItemClassID=b.FItemClassID Where a.FSQLTableName='" & Replace(DesignForm.UpdateTableName, "'", "''") & "' And b.FSQLColumnName='" & Replace(FieldName, "'", "''") & "'"
        End If

        dr = Cnn.GetSingleRow(strSql)
        ' With no metadata row nothing is created or added, and DesignForm.Edited is left
        ' unchanged.
        If dr Is Nothing Then Exit Function

        ' Declared without a type, so every property set below is resolved at run time against
        ' whichever Easy control class was created.
        Dim oCtl
        ' Matching is case-insensitive. These fixed names win over the metadata, so for example an
        ' fmaker column never becomes a lookup combo even if FSrcTable is set.
        Select Case LCase(FieldName)
            ' The key setup applies only under TemplateClass 0. Under other classes fbillid
            ' becomes an ordinary text box, which the metadata settings further down then
            ' configure.
            Case "fbillid"
                oCtl = New EasyTextBox
                If DesignForm.TemplateClass = 0 Then
                    oCtl.DB_Editable = False
                    oCtl.DB_DBKey = True
                    oCtl.Visible = False
                    oCtl.DB_Visible = 0
                    oCtl.DB_Filter = False
                    oCtl.DB_IsCopy = False
                End If

            ' Mirror of fbillid: fid is treated as the hidden key only under TemplateClass 1.
            Case "fid"
                oCtl = New EasyTextBox
                If DesignForm.TemplateClass = 1 Then
                    oCtl.DB_Editable = False
                    oCtl.DB_DBKey = True
                    oCtl.Visible = False
                    oCtl.DB_Visible = 0
                    oCtl.DB_Filter = False
                    oCtl.DB_IsCopy = False
                End If

            Case "fbilltype"
                oCtl = New EasyTextBox
                ' The default is an @-prefixed token string, not a literal value; the same form is
                ' used below for @LoginUserName and @Date.
                oCtl.DB_DefaultValue = "@TemplateID"
                oCtl.DB_Editable = False
                oCtl.Visible = False
                oCtl.DB_Visible = 0
                oCtl.DB_Filter = False
                oCtl.DB_IsCopy = False

            Case "ftype"
                oCtl = New EasyTextBox
                oCtl.DB_DefaultValue = "1"
                oCtl.DB_Editable = False
                ' A LIST source of value;text pairs separated by "|", offering the values -1 and
                ' 1, with 1 as the default.
                oCtl.DB_SourceString = "LIST:-1;红字|1;蓝字"
                oCtl.Visible = False
                oCtl.DB_Visible = 0
                oCtl.DB_IsCopy = False

            Case "fmaker"
                oCtl = New EasyTextBox
                oCtl.DB_DefaultValue = "@LoginUserName"
                oCtl.DB_Editable = False
                oCtl.DB_IsCopy = False

            Case "fmakedate"
                oCtl = New EasyTextBox
                oCtl.DB_DefaultValue = "@Date"
                oCtl.DB_Editable = False
                oCtl.DB_IsCopy = False

            ' Status flag columns become hidden, read-only check boxes that are not carried over
            ' when a record is copied.
            Case "fdisabled", "fcheck", "fcheck1", "fcheck2", "fcheck3", "fcheck4", "fclosed"
                oCtl = New EasyCheckBox
                oCtl.DB_Editable = False
                oCtl.Visible = False
                oCtl.DB_Visible = 0
                oCtl.DB_IsCopy = False

            Case "fchecker1", "fchecker2", "fchecker3", "fchecker4", "fcheckdate1", "fcheckdate2", "fcheckdate3", "fcheckdate4"
                oCtl = New EasyTextBox
                oCtl.DB_Editable = False
                oCtl.DB_IsCopy = False

            Case "fperiod"
                oCtl = New EasyTextBox
                oCtl.DB_DefaultValue = "000000"
                oCtl.DB_Editable = False
                oCtl.DB_IsCopy = False

            Case Else
                ' Columns with no source table get a plain control picked by the Chinese data-type
                ' name stored in FDataType.
                If dr("FSrcTable") = "" Then
                    Select Case dr("FDataType")
                        Case "文本", "备注"
                            oCtl = New EasyTextBox
                            ' Only the "备注" type of the two text types gets a multi-line box with
                            ' its label above.
                            If dr("FDataType") = "备注" Then
                                oCtl.MultiLine = True
                                oCtl.LabelAlign = EasyTextBox.LabelAlignEnum.Top
                            End If
                        Case "整数"
                            oCtl = New EasyTextBox
                        Case "实数", "货币"
                            oCtl = New EasyTextBox
                        Case "逻辑"
                            oCtl = New EasyCheckBox
                        Case "日期"
                            oCtl = New EasyDatePicker
                        Case "图像"
                            oCtl = New EasyImage
                            ' An empty FSize selects single-field storage; any value selects
                            ' multi-field storage.
                            If dr("FSize") = "" Then
                                oCtl.DB_StoreType = EasyImage.StoreTypeEnum.SingleField
                            Else
                                oCtl.DB_StoreType = EasyImage.StoreTypeEnum.MultiField
                            End If
                            If DesignForm.TemplateClass = 1 Then
                                oCtl.DB_ServerStorePath = dr("FImageServerStorePath")
                                ' Under TemplateClass 1 the storage path and maximum size are read
                                ' from the FImageServerStorePath and FEditorType columns of the
                                ' metadata row.
                                oCtl.MaxSize = dr("FEditorType")
                            End If
                        Case "文档"
                            oCtl = New EasyDocument
                            If dr("FSize") = "" Then
                                oCtl.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField
                            Else
                                oCtl.DB_StoreType = EasyDocument.StoreTypeEnum.MultiField
                            End If
                            If DesignForm.TemplateClass = 1 Then
                                oCtl.DB_Encrypt = dr("FAutoPostBack")
                                ' For single-field storage, FImageServerStorePath holds only the
                                ' field for the user's file name. For multi-field storage it holds
                                ' two tab-separated parts: the server path at index 1 and the
                                ' file-name field at index 2.
                                If oCtl.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField Then
                                    oCtl.DB_ServerStorePath = ""
                                    oCtl.DB_UserFileNameStoreField = dr("FImageServerStorePath")
                                Else
                                    oCtl.DB_ServerStorePath = Easy.Win.EasyFC.GetSubString(CStr(dr("FImageServerStorePath")), Chr(9), 1)
                                    oCtl.DB_UserFileNameStoreField = Easy.Win.EasyFC.GetSubString(CStr(dr("FImageServerStorePath")), Chr(9), 2)
                                End If
                                If oCtl.DB_UserFileNameStoreField <> "" Then
                                    oCtl.DB_UserFileNameStoreField = oCtl.DB_UserFileNameStoreField
                                End If
                                oCtl.MaxSize = dr("FEditorType")
                                ' Only the exact value "全名称" selects FullPath; any other FFormat
                                ' selects Name. On the next two lines, compression and the
                                ' embedded editor are on only when their columns equal "1".
                                oCtl.Format = IIf(dr("FFormat") = "全名称", EasyDocument.FormatEnum.FullPath, EasyDocument.FormatEnum.Name)
                                oCtl.DB_Compress = dr("FDynFixedAttachFilter") = "1"
                                oCtl.DB_EmbeddedEditor = dr("FEditMask") = "1"
                            End If
                        Case "颜色"
                            oCtl = New EasyColor
                    End Select
                Else
                    ' A source table makes the column a lookup combo. It needs the connection to
                    ' query DB_SrcTable, stores FSrcField as its value and shows FDisplayField.
                    oCtl = New EasyComboBox
                    oCtl.Connection = Cnn
                    oCtl.DB_SrcTable = Trim(EasyFC.IsNull(dr("FSrcTable"), "", "", False))
                    oCtl.DB_SrcField = Trim(EasyFC.IsNull(dr("FSrcField"), "", "", False))
                    oCtl.Format = Trim(EasyFC.IsNull(dr("FDisplayField"), "", "", False))
                    oCtl.ValueField = Trim(EasyFC.IsNull(dr("FSrcField"), "", "", False))
                    oCtl.DataType = GetDataTypeID(dr("FDataType"))
                    oCtl.Cols.Clear()
                    ' Integer lookups get three columns: a hidden key aliased to the field name,
                    ' plus the filter field and display field, both visible. Example: with
                    ' FieldName FCustID, FFilterField FNumber and FDisplayField FName, the aliases
                    ' are FCustID, FCustID_FNumber and FCustID_FName, and DB_DisplayField ends as
                    ' FCustID_FName.
                    If dr("FDataType") = "整数" Then
                        oCtl.TextField = Trim(EasyFC.IsNull(dr("FFilterField"), "", "", False))
                        oCtl.DB_DisplayField = FieldName & "_" & Trim(EasyFC.IsNull(dr("FDisplayField"), "", "", False))
                        oCtl.Cols.Add()
                        With oCtl.Cols(oCtl.Cols.Count - 1)
                            .Name = dr("FSrcField")
                            .Alias = FieldName
                            .Visible = False
                            .Query = True
                        End With
                        oCtl.Cols.Add()
                        With oCtl.Cols(oCtl.Cols.Count - 1)
                            .Name = dr("FFilterField")
                            .Alias = FieldName & "_" & dr("FFilterField")
                            .Visible = True
                            .Query = True
                        End With
                        oCtl.Cols.Add()
                        With oCtl.Cols(oCtl.Cols.Count - 1)
                            .Name = dr("FDisplayField")
                            .Alias = FieldName & "_" & dr("FDisplayField")
                            oCtl.DB_DisplayField = .Alias
                            .Visible = True
                            .Query = True
                        End With
                    Else
                        ' Non-integer lookups show a single visible column, aliased to the field
                        ' name itself.
                        oCtl.TextField = Trim(EasyFC.IsNull(dr("FDisplayField"), "", "", False))
                        oCtl.Cols.Add()
                        With oCtl.Cols(oCtl.Cols.Count - 1)
                            .Name = dr("FSrcField")
                            .Alias = FieldName
                            .Visible = True
                            .Query = True
                        End With
                    End If

                    ' DB_AttachFilter limits the rows offered while editing. DB_FilterAttachFilter
                    ' is the looser variant, which leaves out the disabled check where one is set.
                    Select Case LCase(oCtl.DB_SrcTable)
                        Case "t_submessage"
                            oCtl.DB_AttachFilter = "FTypeID='" & dr("FSrcFilter") & "' And FDisabled=0"
                            oCtl.DB_FilterAttachFilter = "FTypeID='" & dr("FSrcFilter") & "'"

                        Case "t_itemgroup"
                            oCtl.DB_AttachFilter = "FItemClassID='" & dr("FSrcFilter") & "'"
                            oCtl.DB_FilterAttachFilter = "FItemClassID='" & dr("FSrcFilter") & "'"

                        Case Else
                            Select Case GetTableNameType(dr("FSrcTable"))
                                Case 1
                                    Select Case LCase(oCtl.DB_SrcTable)
                                        Case "t_item"
                                            ' FSrcFilter is inserted as a comma list. Example:
                                            ' "1,2" gives "t_Item.FItemClassID In (1,2) And
                                            ' t_Item.FDetail=1 And t_Item.FDisabled=0".
                                            oCtl.DB_AttachFilter = IIf(dr("FSrcFilter") <> "", "t_Item.FItemClassID In (" & dr("FSrcFilter") & ") And ", "") & "t_Item.FDetail=1 And t_Item.FDisabled=0"
                                            oCtl.DB_FilterAttachFilter = IIf(dr("FSrcFilter") <> "", "t_Item.FItemClassID In (" & dr("FSrcFilter") & ") And ", "") & "t_Item.FDetail=1"
                                        Case Else
                                            ' Other tables of type 1 get only a disabled check,
                                            ' and no filter-attach filter is set.
                                            oCtl.DB_AttachFilter = oCtl.DB_SrcTable & ".FDisabled=0"
                                    End Select

                                Case 2
                                    ' For type 2 sources the last column added above is dropped
                                    ' whenever there is more than one; in the integer layout that
                                    ' is the display-field column.
                                    If oCtl.Cols.Count > 1 Then
                                        oCtl.Cols.Remove(oCtl.Cols.Count - 1)
                                    End If

                                    ' Type 2 rows are always restricted to FCheck1=1, and to
                                    ' FBillType when FSrcFilter is not empty. Types other than 1
                                    ' and 2 get no filters.
                                    If dr("FSrcFilter") = "" Then
                                        oCtl.DB_AttachFilter = oCtl.DB_SrcTable & ".FCheck1=1"
                                    Else
                                        oCtl.DB_AttachFilter = oCtl.DB_SrcTable & ".FBillType='" & dr("FSrcFilter") & "' And " & oCtl.DB_SrcTable & ".FCheck1=1"
                                        oCtl.DB_FilterAttachFilter = oCtl.DB_SrcTable & ".FBillType='" & dr("FSrcFilter") & "'"
                                    End If

                            End Select
                    End Select

                End If

                ' Every metadata-driven control starts out editable; under TemplateClass 1 this is
                ' overwritten from FEditable further down.
                oCtl.DB_Editable = True

        End Select

        ' Image controls skip labelling, border and data type entirely.
        If dr("FDataType") <> "图像" Then
            If Trim(dr("FName")) <> "" Then
                If TypeOf (oCtl) Is EasyCheckBox Then
                    ' Check boxes carry their caption as Text. Other controls get a separate
                    ' label, with BillDesigner_BaseLabelAppend added to the end.
                    oCtl.Text = Trim(dr("FName"))
                Else
                    oCtl.LabelText = Trim(dr("FName")) & BillDesigner_BaseLabelAppend
                    oCtl.ShowLabel = True
                End If
            End If
            If Not TypeOf (oCtl) Is EasyDocument Then
                oCtl.BorderStyle = BillDesigner_BaseControlBorderStyle
            End If
            If Not TypeOf (oCtl) Is EasyDatePicker And Not TypeOf (oCtl) Is EasyCheckBox And Not TypeOf (oCtl) Is EasyDocument Then
                ' This overrides the DataType a combo received earlier: there it came from the raw
                ' FDataType, here from ConverDataType.
                oCtl.DataType = GetDataTypeID(ConverDataType(dr("FDataType")))
            End If
        End If


        oCtl.DB_FieldName = FieldName
        oCtl.DB_Update = True
        ' Under TemplateClass 1 the stored settings replace the defaults set above. This includes
        ' the hidden key's DB_Visible, taken from FVisible, and the fbilltype token default,
        ' replaced by FDefaultValue.
        If DesignForm.TemplateClass = 1 Then
            oCtl.DB_Editable = dr("FEditable")
            oCtl.DB_IsCopy = dr("FIsCopy")
            If Not TypeOf (oCtl) Is EasyCheckBox Then
                oCtl.DB_MustInput = dr("FMustInput")
            End If
            oCtl.DB_Visible = IIf(dr("FVisible"), 1, 0)
            If Not TypeOf (oCtl) Is EasyDocument AndAlso Not TypeOf (oCtl) Is EasyImage Then
                oCtl.DB_Filter = dr("FFilter")
                oCtl.DB_AutoPostBack = dr("FAutoPostBack")
                oCtl.DB_DefaultValue = dr("FDefaultValue")
                If TypeOf (oCtl) Is EasyTextBox Then
                    ' FEditMask is used as the edit mask for text boxes and as the display format
                    ' for date pickers.
                    oCtl.EditMask = dr("FEditMask")
                ElseIf TypeOf (oCtl) Is EasyDatePicker Then
                    oCtl.Format = dr("FEditMask")
                End If
            End If
        End If

        ' Every new control is placed at 20,20 with an empty name before AddObj puts it in the
        ' active container.
        oCtl.Name = ""
        oCtl.Top = 20
        oCtl.Left = 20
        AddObj(DesignForm.ActiveContainer, oCtl, False)
        ' Set only after the control has been added, so a lookup that finds no metadata row leaves
        ' the design unmarked.
        DesignForm.Edited = True
        Return oCtl
    End Function

End Class
