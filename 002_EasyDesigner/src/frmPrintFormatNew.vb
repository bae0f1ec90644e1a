''' <summary>
''' A dialog that creates a new print template and opens it in the designer. On load, LoadParent
''' fills the parent selector according to FormatClass: bill templates for 0, reports for 1, item
''' classes for 2, and a group code box for 3. It then preselects the entry that matches ParentID.
''' btnOk_Click validates the code and name and checks that both are unique within the class and
''' parent. It then inserts the row with fixed default page settings and shows a frmPrintDesigner
''' configured with the same values. The caller must set FormatClass and ParentID before the form
''' loads, because loading reads them.
''' </summary>
Public Class frmPrintFormatNew
    Friend FormatClass As Integer
    ''' <summary>
    ''' Composite key read in parts: the field before "|" gives, through a comma split, the node-key
    ''' prefix that filters parents, and the field after "|" is the value to preselect; for class 3
    ''' the text from the fourth character on is read as a number, so "grp12" gives 12.
    ''' </summary>
    Friend ParentID As String

    Private Sub frmFormatNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadParent()
    End Sub

    Private Sub LoadParent()
        Dim Rs As DataTable
        Dim Rw As DataRow
        Dim SQL As String
        Dim i As Integer
        ' Each class reads a different parent table; an unknown class leaves the selector empty.
        Select Case FormatClass
            Case 0
                lblParent.Text = "单据："
                ' The outer join with isnull keeps templates that have no group row; they still
                ' match when the extracted prefix is empty, because the pattern becomes just '%'.
                SQL = "Select a.FTemplateID,a.FTemplateName from t_m_form a left outer join t_menu_tvw_group t on t.FClass='Bill' And a.FParentID=t.FID Where a.FClass=0 And isnull(t.FNodeKey,'') like '" _
                        & Easy.Win.EasyFC.GetSubString(Easy.Win.EasyFC.GetSubString(ParentID, "|", 1), ",", 2) & "%' Order by t.FCode,a.FIndex"
                Rs = Cnn.GetDataTable(SQL)
                For Each Rw In Rs.Rows
                    cmbParent.AddItem(CStr(Rw.Item("FTemplateName")), Rw.Item("FTemplateID"))
                Next
                ' The first item is the default, and the loop overrides it with any item whose
                ' value equals the part after "|"; if several match, the last one wins.
                If cmbParent.Items.Count > 0 Then
                    cmbParent.SelectedIndex = 0
                    If ParentID <> "" Then
                        For i = 0 To cmbParent.Items.Count - 1
                            If cmbParent.ItemValue(i) = Easy.Win.EasyFC.GetSubString(ParentID, "|", 2) Then
                                cmbParent.SelectedIndex = i
                            End If
                        Next
                    End If
                End If
            Case 1
                lblParent.Text = "报表："
                SQL = "Select a.FReportID,a.FReportName from t_r_main a left outer join t_menu_tvw_group t on t.FClass='Report' And a.FParentID=t.FID Where isnull(t.FNodeKey,'') like '" _
                        & Easy.Win.EasyFC.GetSubString(Easy.Win.EasyFC.GetSubString(ParentID, "|", 1), ",", 2) & "%' Order by t.FCode,a.FIndex"
                Rs = Cnn.GetDataTable(SQL)
                For Each Rw In Rs.Rows
                    cmbParent.AddItem(CStr(Rw.Item("FReportName")), Rw.Item("FReportID"))
                Next
                If cmbParent.Items.Count > 0 Then
                    cmbParent.SelectedIndex = 0
                    If ParentID <> "" Then
                        For i = 0 To cmbParent.Items.Count - 1
                            If cmbParent.ItemValue(i) = Easy.Win.EasyFC.GetSubString(ParentID, "|", 2) Then
                                cmbParent.SelectedIndex = i
                            End If
                        Next
                    End If
                End If
            Case 2
                lblParent.Text = "基础资料："
                SQL = "Select FItemClassID,FName from t_ItemClass Order by FIndex"
                Rs = Cnn.GetDataTable(SQL)
                For Each Rw In Rs.Rows
                    cmbParent.AddItem(CStr(Rw.Item("FName")), Rw.Item("FItemClassID"))
                Next
                If cmbParent.Items.Count > 0 Then
                    cmbParent.SelectedIndex = 0
                    If ParentID <> "" Then
                        For i = 0 To cmbParent.Items.Count - 1
                            ' The item class ID is converted to text before the comparison,
                            ' because ParentID is a string.
                            If CStr(cmbParent.ItemValue(i)) = Easy.Win.EasyFC.GetSubString(ParentID, "|", 2) Then
                                cmbParent.SelectedIndex = i
                            End If
                        Next
                    End If
                End If
            Case 3
                lblParent.Text = "上级组："
                ' Groups are chosen by code rather than from a list, so the combo is hidden and
                ' the code box is bound to the shared connection.
                cmbParent.Visible = False
                txtParentCode.Visible = True
                txtParentCode.Connection = Cnn
                txtParentCode.Value(True) = Val(Mid(ParentID, 4))
        End Select
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim MF As frmPrintDesigner
        Dim FID As String
        Dim FName As String
        Dim SQL As String

        FID = Trim(txtFormatID.Text)
        FName = Trim(txtFormatName.Text)

        If FID = "" Then
            MsgBox("请输入模板代码！", MsgBoxStyle.Information, "提示")
            txtFormatID.Focus()
            Exit Sub
        End If
        If FName = "" Then
            MsgBox("请输入模板名称！", MsgBoxStyle.Information, "提示")
            txtFormatName.Focus()
            Exit Sub
        End If

        ' Uniqueness is scoped to this class and, except for groups, to the selected parent, so
        ' the same code may exist under a different parent.
        If Not EasyUser.IsUnique(Cnn, "t_pnt_form", "FFormatID", FID, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=" & CStr(FormatClass) & IIf(FormatClass <> 3, " And FParentID='" & cmbParent.SelectedValue & "'", ""), "指定的模板代码已存在！", Easy.Win.EasyUser.DBKeyDataType.String) Then
            txtFormatID.Focus()
            Exit Sub
        End If
        If Not EasyUser.IsUnique(Cnn, "t_pnt_form", "FFormatName", FName, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=" & CStr(FormatClass) & IIf(FormatClass <> 3, " And FParentID='" & cmbParent.SelectedValue & "'", ""), "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) Then
            txtFormatName.Focus()
            Exit Sub
        End If

        Try
            ' Quotes in user text are doubled for the SQL literal, and the parent value comes from
            ' the code box for groups. The defaults are a single 210×140 portrait page with 10 on
            ' every margin and empty XML fields.
            SQL = "Insert into t_pnt_form(FFormatID,FFormatName,FComment,FClass,FParentID,FDefault,FVisible,FPageName,FPageWidth,FPageHeight,FPageDirection,FPageCount,FFixPrint,FMarginTop,FMarginLeft,FMarginRight,FMarginBottom,FXMLDocument,FXmlReportName,FXmlDetailTableName)" _
                & "values('" & Replace(FID, "'", "''") & "','" & Replace(FName, "'", "''") & "','" & Replace(txtComment.Text, "'", "''") & "'," & CStr(FormatClass) & ",'" & IIf(FormatClass <> 3, cmbParent.SelectedValue, txtParentCode.Value(True)) & "',0,1,'凭证(210×140)',210,140,'纵向',1,0,10,10,10,10,'','','')"
            Cnn.Execute(SQL)
        Catch ex As Exception
            MsgBox("新建模板错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try

        ' These designer settings repeat the defaults in the insert above, so a change to one must
        ' be made in both.
        MF = New frmPrintDesigner
        MF.MdiParent = MainWin
        MF.FormatClass = FormatClass
        MF.ParentID = IIf(FormatClass <> 3, cmbParent.SelectedValue, txtParentCode.Value(True))
        MF.FormatID = FID
        MF.FormatName = FName
        MF.PageCount = 1
        MF.PageName = "凭证(210×140)"
        MF.PageDirection = "纵向"
        MF.PageWidth = 210
        MF.PageHeight = 140
        MF.MarginLeft = 10
        MF.MarginRight = 10
        MF.MarginTop = 10
        MF.MarginBottom = 10
        MF.PageCount = 1

        ' Bill templates seed the layout from the selected bill; an item class seeds it only when
        ' a class-1 row in t_m_form has the same ID. Reports and groups start blank.
        Select Case FormatClass
            Case 0
                LoadFromBillTemplate(MF, cmbParent.SelectedValue)
            Case 1

            Case 2
                Dim RptModule As String
                RptModule = Cnn.GetSingleValue("Select FTemplateID from t_m_form Where FClass=1 And FTemplateID='" & cmbParent.SelectedValue & "'")
                If RptModule <> "" Then
                    LoadFromBillTemplate(MF, RptModule)
                End If
            Case 3

        End Select

        MF.Show()
        ' Marks the freshly inserted template as edited in the open designer.
        MF.Edited = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the list first, because LoadParent only appends items.
    ''' </summary>
    Private Sub chkShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cmbParent.Items.Clear()
        LoadParent()

    End Sub

End Class
