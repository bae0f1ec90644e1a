Imports Easy.Win.EasyWhere

Partial Module ModBillList

    ''' <summary>
    ''' Opens the list of TemplateID's bills (BillListForm). The list shows the bills the template's
    ''' and FixedAttachFilter's conditions allow; with ShowFilterDialog the template's filter dialog
    ''' (with the saved scheme FilterProjID) picks them first, and a cancel opens nothing; with
    ''' NotShowFilterDialog they are all read; with None the list opens empty. Modeless lists are
    ''' returned, placed as CustomDataList places its windows (FormBound, Owner, MdiParent).
    ''' </summary>
    Public Function BillList(ByVal Modal As FormShowConstants, ByVal Owner As Object, ByVal TemplateID As String, _
                             Optional ByVal FixedAttachFilter As String = Nothing, Optional ByVal FormText As String = "列表", _
                             Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.ShowFilterDialog, _
                             Optional ByVal FilterProjID As String = Nothing, Optional ByVal FormBound As Object = Nothing, _
                             Optional ByVal FormBorderStyle As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable, _
                             Optional ByVal ShowMenu As Boolean = True, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True) As Windows.Forms.Form
        If Not EasyUser.CheckEnabledBillView(TemplateID, True, 0) Then Return Nothing
        ' Single quotes are doubled so the ID can sit inside the SQL literals here and in the
        ' FBillType filter below; for example, A'B becomes A''B.
        Dim SQLTemplateID As String = Replace(TemplateID, "'", "''")
        ' Only the FClass=0 row of the template is read, and a missing row gives Nothing, which
        ' ends the call after the message.
        Dim Dr As DataRow = CnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName,FSourceString,FFixedAttachFilter,FMultiData,FListDefOrderBy from t_m_form where FTemplateID='" & SQLTemplateID & "' And FClass=0")
        If Dr Is Nothing Then
            MsgBox("指定单据不存在！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If

        Dim strWhere As String = "", strOrderBy As String = "", strDepiction As String = ""
        ' Only this mode fills the where, order and description strings. The other modes pass them
        ' empty, so the list is limited only by the source string's own conditions.
        If RetrieveAfterOpen = RetrieveAfterOpenEnum.ShowFilterDialog Then
            ' FilterProjName is set on EasyWhere before GetWhere runs, so the dialog opens with
            ' that scheme.
            If FilterProjID <> "" Then EasyWhere.FilterProjName = FilterProjID
            If Not EasyWhere.GetWhere(TemplateID, Win.EasyWhere.QueryTypeEnum.BillBase, Nothing, False, Nothing) Then Return Nothing
            strWhere = EasyWhere.WhereString
            ' Appending "" turns a Nothing order string into an empty one.
            strOrderBy = EasyWhere.OrderByString & ""
            strDepiction = EasyWhere.WhereDepiction
        End If

        Dim f As New BillListForm
        f.TemplateID = TemplateID
        f.QueryID = TemplateID
        f.QueryType = Win.EasyWhere.QueryTypeEnum.BillBase
        f.SourceString = RemoveImageColumns(TemplateID, CStr(Dr("FSourceString")), Nothing)
        ' WithSQLWhere records whether the source already has a Where, so each condition below
        ' starts with " Where " or " And ". For example, a source with no Where, FMultiData true
        ' and a stored filter x=1 gives "... Where T.FBillType='B1' And (x=1)".
        f.WithSQLWhere = EasyWhere.FindSQLWhere(f.SourceString) > 0
        If CBool(Dr("FMultiData")) Then
            ' The stored table name is trimmed before it prefixes FBillType.
            f.SourceString &= IIf(f.WithSQLWhere, " And ", " Where ") & Trim(CStr(Dr("FUpdateTableName"))) & ".FBillType='" & SQLTemplateID & "'"
            f.WithSQLWhere = True
        End If
        If Dr("FFixedAttachFilter") & "" <> "" Then
            ' The stored filter goes through SetSysPara before it is wrapped in parentheses.
            f.SourceString &= IIf(f.WithSQLWhere, " And ", " Where ") & "(" & EasyWhere.SetSysPara(CStr(Dr("FFixedAttachFilter"))) & ")"
            f.WithSQLWhere = True
        End If
        If FixedAttachFilter <> "" Then
            ' The caller's filter is appended as given, in parentheses, with no SetSysPara step.
            f.SourceString &= IIf(f.WithSQLWhere, " And ", " Where ") & "(" & FixedAttachFilter & ")"
            f.WithSQLWhere = True
        End If
        ' A null FListDefOrderBy reads as empty. Only the part GetSubString returns at index 1 of
        ' the tab-separated value becomes the default order.
        Dim DefOrderBy As String = EasyFC.GetSubString(EasyFC.IsNull(Dr("FListDefOrderBy"), "", "", False), vbTab, 1)
        ' This default order stays on the form. The dialog's order is passed separately to
        ' ShowData.
        If DefOrderBy <> "" Then f.OrderByString = " Order By " & DefOrderBy
        f.Text = CStr(Dr("FTemplateName")) & IIf(FormText <> "", "-" & FormText, "")
        f.lblDataName.Text = CStr(Dr("FTemplateName"))
        ' Template metadata comes from CnnMain, but the grid reads and updates its rows through
        ' CnnAccount.
        f.Grid.UpdateTableName = CStr(Dr("FUpdateTableName"))
        f.Grid.Connection = CnnAccount
        ' Columns are built from the template's layout after the source string is complete.
        AddBillColumns(f.Grid, TemplateID)

        If RetrieveAfterOpen <> RetrieveAfterOpenEnum.None Then
            Dim splash As frmSplash = Nothing
            ' The splash appears only for a standalone window, one with no FormBound.
            If FormBound Is Nothing Then
                splash = New frmSplash
                splash.Label1.Text = "正在查询并装载数据，请稍等..."
                splash.Show()
                splash.Refresh()
            End If
            ' Finally disposes the splash even when ShowData throws.
            Try
                f.ShowData(strWhere, "", strOrderBy, strDepiction)
                f.Grid.AutoSizeCols(False)
            Finally
                If splash IsNot Nothing Then splash.Dispose()
            End Try
        End If
        ' Grid settings are read after the columns exist, under the same key prefix as the saved
        ' window size below.
        EasyUser.ReadGridSetting(f.Grid, "MiriBex-" & TemplateID & "-BillListForm")

        If FormBound Is Nothing Then
            ' The size is stored as "width,height", so "800,600" gives Width 800 and Height 600. A
            ' missing part reads through Val as 0.
            Dim str As String = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-BillListForm", "")
            If str <> "" Then
                f.Width = Val(EasyFC.GetSubString(str, ",", 1))
                f.Height = Val(EasyFC.GetSubString(str, ",", 2))
            End If
            ' The window state is stored under its own key and defaults to 0 when unsaved.
            f.WindowState = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-BillListFormWindowState", 0)
        Else
            ' Only FixedSingle and None change the border. Any other style keeps the form's own
            ' border.
            If FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
                f.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
                f.MaximizeBox = False
                f.MinimizeBox = False
            ElseIf FormBorderStyle = System.Windows.Forms.FormBorderStyle.None Then
                f.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                f.cmdExit.Visible = False
            End If
            ' Menu, toolbar and status bar visibility is applied only when FormBound is given.
            f.C1MainMenu1.Visible = ShowMenu
            f.C1ToolBar1.Visible = ShowToolBar
            f.StatusStrip1.Visible = ShowStatusBar
            f.StartPosition = FormStartPosition.Manual
            ' FormBound is late-bound, so any object with Top, Left, Width and Height will do.
            f.Top = FormBound.Top
            f.Left = FormBound.Left
            f.Width = FormBound.Width
            f.Height = FormBound.Height
        End If

        ' A modal list is disposed once closed, and Nothing is returned so the caller never holds
        ' a disposed form.
        If Modal = FormShowConstants.vbModal Then
            f.ShowDialog()
            f.Dispose()
            Return Nothing
        End If
        ' A Form MdiParent makes the list its MDI child. Any other MdiParent is used as the owner,
        ' but only when no owner was given.
        If MdiParent IsNot Nothing Then
            If TypeOf MdiParent Is Form Then
                f.MdiParent = MdiParent
            ElseIf Owner Is Nothing Then
                Owner = MdiParent
            End If
        End If
        ' An MDI child is shown in its parent, never as an owned window.
        If Owner Is Nothing OrElse f.IsMdiChild Then
            f.Show()
        Else
            ' Owned and embedded lists stay out of the taskbar.
            f.ShowInTaskbar = False
            If TypeOf Owner Is Form Then
                f.Show(Owner)
            ElseIf TypeOf Owner Is Panel Then
                ' In a panel, the form becomes a non-top-level control that fills the panel, and
                ' it is shown before it is added to the panel's controls.
                f.TopLevel = False
                f.Dock = DockStyle.Fill
                f.Show()
                Owner.Controls.Add(f)
            Else
                ' Any other owner is used late-bound through TabPages.Add. When either status
                ' panel exists, the whole status strip is hidden; otherwise only the client,
                ' account and user labels are hidden.
                If StatusBarStatePanel IsNot Nothing Or StatusBarHelpPanel IsNot Nothing Then
                    f.StatusStrip1.Visible = False
                Else
                    f.stbClientName.Visible = False
                    f.stbAccountName.Visible = False
                    f.stbUserName.Visible = False
                End If
                Owner.TabPages.Add(f)
            End If
        End If
        Return f
    End Function

    ''' <summary>
    ''' One column per header field of the template, with its caption, kind and visibility (a
    ''' protected field only where the user may see it), in the order of the bill's layout.
    ''' </summary>
    Private Sub AddBillColumns(ByVal Grid As EasyGrid, ByVal TemplateID As String)
        ' Captions use FDescript first, then the label without a trailing colon of either width,
        ' then the field name. Types 6 and 7 are left out, and rows follow the form layout by
        ' FTop, then FLeft.
        Dim dt As DataTable = CnnMain.GetDataTable("Select FCtlClass,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end," & _
            "FColumnInfo,FFieldName=case isnull(FDisplayField,'') when '' then FFieldName else FDisplayField end,FDataType,FVisible,FProtect,FViewableUsers from t_m_ctl_base " & _
            "where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName<>'' And FDataType<>6 And FDataType<>7 Order by FTop,FLeft,FVisible desc")
        For Each r As DataRow In dt.Rows
            ' A field name already present is skipped, so when two controls show the same field,
            ' the first in layout order keeps the column.
            If Grid.Cols.IndexOf(CStr(r("FFieldName")), False) >= 0 Then Continue For
            Dim C As EasyGrid.Column = Grid.Cols.Add
            C.FieldName = CStr(r("FFieldName"))
            C.Caption = CStr(r("FCaption"))
            Select Case CInt(r("FDataType"))
                Case 2
                    ' A numeric ComboBox keeps the default text column type and alignment.
                    If r("FCtlClass") <> "ComboBox" Then
                        C.FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                        C.TextAlign = EasyGrid.Column.AlignEnum.Right
                    End If
                Case 3
                    C.FieldType = EasyGrid.Column.FieldTypeEnum.Date
                Case 4
                    ' A boolean caption that fell back to the field name is replaced by
                    ' FColumnInfo.
                    C.Caption = CStr(IIf(r("FCaption") = r("FFieldName"), r("FColumnInfo"), r("FCaption")))
                    C.FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
                    C.TextAlign = EasyGrid.Column.AlignEnum.Center
            End Select
            If CBool(r("FProtect")) Then
                ' Visible2 keeps the rights result, and Visible needs both that result and the
                ' configured flag.
                C.Visible2 = EasyUser.CheckEnabled(r("FViewableUsers"), 0)
                C.Visible = CBool(r("FVisible")) AndAlso C.Visible2
            Else
                C.Visible = CBool(r("FVisible"))
            End If
        Next
        ' The metadata table is disposed once all columns exist.
        dt.Dispose()
        ' The bill's internal ID opens it; it is read but not shown unless a field shows it.
        If Grid.Cols.IndexOf("FBillID", False) < 0 Then
            ' The column is added last and hidden, after the layout columns.
            Dim C As EasyGrid.Column = Grid.Cols.Add
            C.FieldName = "FBillID"
            C.Caption = "FBillID"
            C.Visible = False
        End If
    End Sub

End Module
