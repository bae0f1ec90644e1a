' Creates one of three kinds of t_m_form rows under the parent node ParentID: a bill template
' (FClass 0), a basic-data edit template (FClass 1) or a menu link (FClass -1), picked with
' RadioButton1, 2 or 3. The shared radio handler swaps which picker combo is visible and relabels
' the shared code and name boxes, filling the basic-class and command pickers from the database
' the first time each is shown. The combo change handlers copy the picked item into those boxes.
' btnOk_Click checks them and writes rows through Cnn, copying template layouts read from
' CnnDBCenter, then opens a frmBillDesigner on a new template. Both template kinds are written
' inside one transaction; the menu link is a single insert.
Imports Easy.Win

Public Class frmBillTemplateNew
    ''' <summary>
    ''' Parent node id for the new row. The caller must set it before the form loads, because
    ''' FrmTemplateEdit_Load pushes it into txtParentCode, and every insert reads it back from
    ''' there.
    ''' </summary>
    Public ParentID As Integer

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmTemplateEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection is set before the parent value is assigned on the next step.
        txtParentCode.Connection = Cnn

        txtParentCode.Value(True) = ParentID

        With Me.cmbModel
            Dim t As DataTable
            Dim I As Integer

            ' Index 0 is always this blank placeholder, so btnOk_Click treats SelectedIndex 0 as
            ' "no standard template" and inserts an empty form instead of copying one.
            .AddItem("空白")

            ' Standard templates are listed only when the center connection is a different object
            ' from Cnn; otherwise only the blank entry exists and index 0 is selected.
            If CnnDBCenter IsNot Cnn Then
                t = CnnDBCenter.GetDataTable("Select FTemplateID,FTemplateName from t_m_form Where FClass=0 And FVisible=1 Order by FTemplateID")
                For I = 0 To t.Rows.Count - 1
                    .AddItem(t.Rows(I).Item("FTemplateName"), t.Rows(I).Item("FTemplateID"))
                Next
                ' Preselects the first real template when at least one was found, e.g. two rows
                ' give three items and index 1 is chosen.
                If .Items.Count > 1 Then
                    .SelectedIndex = 1
                Else
                    .SelectedIndex = 0
                End If
            Else
                .SelectedIndex = 0
            End If

        End With
    End Sub

    ''' <summary>
    ''' One handler for all three radio buttons; Select Case True runs the first branch whose button
    ''' is checked. txtTemplateID and txtTemplateName are shared by every mode, so each branch
    ''' resets or refills them.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        Select Case True
            Case RadioButton1.Checked
                cmbModel.Visible = True
                cmbBasicClass.Visible = False
                cmbCommand.Visible = False
                btnSelCommand.Visible = False
                Label1.Text = "标准模板："
                txtTemplateID.Text = ""
                txtTemplateName.Text = ""
                lblBasicTemplateMsg.Visible = False
                lblTemplateCode.Text = "模板代码："
                lblTemplateName.Text = "模板名称："
                chkMenuBatchVisible.Visible = False
                lblURL.Visible = False
                txtURL.Visible = False
            Case RadioButton2.Checked
                With cmbBasicClass
                    Dim t As DataTable, I As Integer
                    ' The basic classes are loaded only once, on the first switch to this mode,
                    ' and the first class is then selected.
                    If .Items.Count = 0 Then
                        t = Cnn.GetDataTable("Select FItemClassID,FName from t_ItemClass Where FVisible=1 Order by FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FName"), t.Rows(I).Item("FItemClassID"))
                        Next
                        .SelectedIndex = 0
                    End If
                End With

                cmbModel.Visible = False
                cmbBasicClass.Visible = True
                cmbCommand.Visible = False
                btnSelCommand.Visible = False
                Label1.Text = "基础资料："
                ' The code and name come straight from the selected class, so in this mode
                ' btnOk_Click does no empty or character checks of its own.
                txtTemplateID.Text = cmbBasicClass.SelectedValue
                txtTemplateName.Text = cmbBasicClass.SelectedItem
                lblBasicTemplateMsg.Visible = True
                lblTemplateCode.Text = "模板代码："
                lblTemplateName.Text = "模板名称："
                chkMenuBatchVisible.Visible = False
                lblURL.Visible = False
                txtURL.Visible = False
            Case RadioButton3.Checked
                With cmbCommand
                    Dim t As DataTable, I As Integer
                    ' Filled only once. Every item value is "Kind:Id", and the kind prefix is what
                    ' cmbCommand_SelectedValueChanged and btnSelCommand_Click rely on; index 0 is
                    ' a blank entry that leaves the code, name and URL to be typed.
                    If .Items.Count = 0 Then
                        .AddItem("空白")
                        t = Cnn.GetDataTable("Select a.FCommandName,a.FCommandText from t_menu_tvw_udf_command a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='UDFCmd' Order by b.FCode,a.FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FCommandText"), "UDF:" & t.Rows(I).Item("FCommandName"))
                        Next
                        t.Dispose()
                        t = Cnn.GetDataTable("Select a.FSQLTableName,a.FName from t_ItemClass a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Basic' Order by b.FCode,a.FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FName"), "Basic:" & t.Rows(I).Item("FSQLTableName"))
                        Next
                        t.Dispose()
                        t = Cnn.GetDataTable("Select a.FTypeID,a.FName from t_SubMesType a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Ass' Order by b.FCode,a.FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FName"), "Ass:" & t.Rows(I).Item("FTypeID"))
                        Next
                        t.Dispose()
                        ' Each bill template gets two entries: "Template:" for the template itself
                        ' and "Template-List:" for its batch-processing view.
                        t = Cnn.GetDataTable("Select a.FTemplateID,a.FTemplateName from t_m_form a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Bill' Where a.FClass=0 Order by b.FCode,a.FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FTemplateName"), "Template:" & t.Rows(I).Item("FTemplateID"))
                            .AddItem(t.Rows(I).Item("FTemplateName") & "-批量处理", "Template-List:" & t.Rows(I).Item("FTemplateID"))
                        Next
                        t.Dispose()
                        t = Cnn.GetDataTable("Select a.FReportID,a.FReportName from t_r_main a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Report' Where a.FReportStyle>-1 Order by b.FCode,a.FIndex")
                        For I = 0 To t.Rows.Count - 1
                            .AddItem(t.Rows(I).Item("FReportName"), "Report:" & t.Rows(I).Item("FReportID"))
                        Next
                        t.Dispose()
                        .SelectedIndex = 0
                    End If
                End With

                cmbModel.Visible = False
                cmbBasicClass.Visible = False
                cmbCommand.Visible = True
                btnSelCommand.Visible = True
                Label1.Text = "链接命令："
                txtTemplateID.Text = cmbCommand.SelectedValue
                ' The blank entry at index 0 must not put its caption into the name box.
                If cmbCommand.SelectedIndex = 0 Then
                    txtTemplateName.Text = ""
                Else
                    txtTemplateName.Text = cmbCommand.SelectedItem
                End If
                lblBasicTemplateMsg.Visible = False
                lblTemplateCode.Text = "菜单代码："
                lblTemplateName.Text = "菜单名称："
                chkMenuBatchVisible.Visible = True
                lblURL.Visible = True
                txtURL.Visible = True
        End Select
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim Code As String, Name As String
        Dim MySQL As String, I As Integer
        Dim MyTpl As frmBillDesigner

        ' Same dispatch as the radio handler. Every validation failure focuses the offending box
        ' where it can and exits, leaving the dialog open.
        Select Case True
            Case RadioButton1.Checked
                Code = Trim(txtTemplateID.Text)
                Name = Trim(txtTemplateName.Text)

                If Code = "" Then
                    MsgBox("请输入模板代码！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateID.Focus()
                    Exit Sub
                End If
                ' Codes are later embedded in SQL literals and in "Kind:Id" command values, so
                ' quotes, spaces and colons are rejected here; the menu branch rejects only quotes
                ' and spaces.
                If InStr(Code, "'") > 0 Or InStr(Code, " ") > 0 Or InStr(Code, ":") > 0 Then
                    MsgBox("代码中不能有空格、单引号、冒号之类的字符！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateID.Focus()
                    Exit Sub
                End If
                If Name = "" Then
                    MsgBox("请输入模板名称！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateName.Focus()
                    Exit Sub
                End If
                ' The warning text goes to IsUnique as an argument, so no MsgBox appears here when
                ' the check fails.
                If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateID", Code, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的模板代码已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
                    txtTemplateID.Focus()
                    Exit Sub
                End If
                ' The name is checked with the extra condition "FClass=0", so the comparison is
                ' limited to bill templates.
                If Not RadioButton3.Checked AndAlso EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateName", Name, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass=0", "指定的模板名称已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
                    txtTemplateName.Focus()
                    Exit Sub
                End If

                ' Every write below goes through Cnn inside this transaction. The catch rolls it
                ' back and leaves the dialog open, so a failed copy leaves no partial template
                ' behind.
                Cnn.BeginTrans()

                Try
                    ' Index above 0 means a standard template was picked. Its t_m_form row is
                    ' copied first, because the Update that follows finds the new row by the new
                    ' Code; the control and command tables are copied after it with the same
                    ' source filter and new key.
                    If cmbModel.SelectedIndex > 0 Then
                        ' Appending "" turns a Nothing SelectedValue into an empty string before
                        ' it is encoded.
                        CnnDBCenter.CopyData("t_m_form", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)

                        Cnn.Execute("Update t_m_form set FTemplateName='" & EasyFC.SQLEncode(Name) & "',FViewableUsers='" & EasyFC.SQLEncode(UserID & "") & "',FParentID=" & txtParentCode.Value(True) & " Where FTemplateID='" & EasyFC.SQLEncode(Code) & "'")

                        CnnDBCenter.CopyData("t_m_ctl_base", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_label", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_image", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_button", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_grid", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_gridcol", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_line", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_tabControl", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_command", Cnn, "FTemplateID='" & EasyFC.SQLEncode(cmbModel.SelectedValue & "") & "'", "FTemplateID", Code)
                    Else
                        ' With no template to copy, a default 800x500 form row is inserted
                        ' directly with FClass 0 and visibility and protect flags of 1.
                        MySQL = "Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect)values('" & EasyFC.SQLEncode(Code) & "','" & EasyFC.SQLEncode(Name) & "','" & EasyFC.SQLEncode(txtComment.Text) & "',0," & txtParentCode.Value(True) & ",800,500,'自定义','纵向',790,490,0,0,0,'',0,'" & EasyFC.SQLEncode(UserID & "") & "',1,1)"
                        Cnn.Execute(MySQL)
                    End If

                    ' The next sibling position is the largest FIndex under the same parent plus
                    ' one; no siblings gives isnull(NULL,0)+1 = 1, and siblings at 1, 2 and 5 give
                    ' 6.
                    I = Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_m_form where FParentID=" & txtParentCode.Value(True))
                    Cnn.Execute("Update t_m_form set FIndex=" & I & ",FComment='" & EasyFC.SQLEncode(txtComment.Text) & "',FModiDate=getdate() Where FTemplateID='" & EasyFC.SQLEncode(Code) & "'")

                    Cnn.CommitTrans()
                Catch ex As Exception
                    Cnn.RollbackTrans()
                    MsgBox("新建模板错误，信息：" & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End Try

                ' The designer is opened only after the commit succeeded, as an MDI child of
                ' MainWin, and loads the template back from Cnn by its code.
                MyTpl = New frmBillDesigner
                MyTpl.MdiParent = MainWin

                ModBillDesign.LoadTemplate(MyTpl, Code, Cnn)

                MyTpl.Show()
            Case RadioButton2.Checked
                Code = Trim(txtTemplateID.Text)
                Name = Trim(txtTemplateName.Text)

                ' Two checks run on the same code. The first, with the condition "FClass<>1",
                ' reports a clash with a bill template; the second, without a condition, reports
                ' an existing basic-data template.
                If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateID", Code, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass<>1", "指定的基础资料编辑模板代码已被单据占用，请修改单据模板代码或基础资料类别代码！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
                    Exit Sub
                End If
                If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateID", Code, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的基础资料编辑模板已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
                    txtTemplateID.Focus()
                    Exit Sub
                End If

                Cnn.BeginTrans()

                Try
                    ' When the center database holds the 'BasalBasic' template it is used as the
                    ' layout source. Otherwise a bare FClass 1 row is inserted, pointing at the
                    ' class's SQL table.
                    If CnnDBCenter.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='BasalBasic'") > 0 Then
                        CnnDBCenter.CopyData("t_m_form", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)

                        ' FClass is forced to 1 and FUpdateTableName is looked up from t_ItemClass
                        ' for the selected class, so the copied layout saves to that class's
                        ' table.
                        MySQL = "Update t_m_form set FClass=1,FTemplateName='" & EasyFC.SQLEncode(Name) & "',FUpdateTableName='" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(cmbBasicClass.SelectedValue & "") & "'") & "") & "',FParentID=" & txtParentCode.Value(True) & " Where FTemplateID='" & EasyFC.SQLEncode(Code) & "'"
                        Cnn.Execute(MySQL)

                        CnnDBCenter.CopyData("t_m_ctl_base", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_label", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_image", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_button", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_grid", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_gridcol", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_line", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)
                        CnnDBCenter.CopyData("t_m_ctl_tabControl", Cnn, "FTemplateID='BasalBasic'", "FTemplateID", Code)

                        ' Labels in the copied layout whose text equals the placeholder string are
                        ' renamed to the class's own name; LIKE without wildcards matches only
                        ' that exact text.
                        MySQL = "Update t_m_ctl_label set FText='" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(cmbBasicClass.SelectedValue & "") & "'") & "") & "' Where FTemplateID='" & EasyFC.SQLEncode(Code) & "' And FText like '基础资料名称'"
                        Cnn.Execute(MySQL)

                        Dim t As DataTable
                        ' Walks the class's property descriptions to adjust the copied FParentID
                        ' field. LCase makes the column-name match case-insensitive, and columns
                        ' not listed in the Case arms cause no update.
                        t = Cnn.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(cmbBasicClass.SelectedValue & "") & "' Order by FIndex")
                        For I = 0 To t.Rows.Count - 1
                            Select Case LCase(t.Rows(I).Item("FSQLColumnName"))
                                Case "fid", "fcode", "fname", "fdisabled"
                                    '不写
                                Case "fparentid"
                                    If t.Rows(I).Item("FSrcTable") = "t_ItemGroup" Then
                                        ' The filter is encoded twice because it is a quoted
                                        ' literal inside FAttachFilter, which is itself a literal
                                        ' in this statement. For example, FSrcFilter 5 is stored
                                        ' as t_ItemGroup.FItemClassID='5'.
                                        MySQL = "Update t_m_ctl_base set FAttachFilter='t_ItemGroup.FItemClassID=''" & EasyFC.SQLEncode(EasyFC.SQLEncode(t.Rows(I).Item("FSrcFilter") & "")) & "''' Where FTemplateID='" & EasyFC.SQLEncode(Code) & "' And FFieldName='FParentID'"
                                    Else
                                        ' Any other source table replaces FSrcTable on the
                                        ' FParentID field instead of adding a filter.
                                        MySQL = "Update t_m_ctl_base set FSrcTable='" & EasyFC.SQLEncode(t.Rows(I).Item("FSrcTable") & "") & "' Where FTemplateID='" & EasyFC.SQLEncode(Code) & "' And FFieldName='FParentID'"
                                    End If
                                    Cnn.Execute(MySQL)
                            End Select
                        Next
                    Else
                        MySQL = "Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FUpdateTableName,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible)values('" & EasyFC.SQLEncode(Code) & "','" & EasyFC.SQLEncode(Name) & "','" & EasyFC.SQLEncode(txtComment.Text) & "',1," & txtParentCode.Value(True) & ",'" & EasyFC.SQLEncode(Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(cmbBasicClass.SelectedValue & "") & "'") & "") & "',800,500,'自定义','纵向',790,490,0,0,0,'',0,'" & EasyFC.SQLEncode(UserID & "") & "',0)"
                        Cnn.Execute(MySQL)
                    End If

                    I = Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_m_form where FParentID=" & txtParentCode.Value(True))
                    Cnn.Execute("Update t_m_form set FIndex=" & I & ",FComment='" & EasyFC.SQLEncode(txtComment.Text) & "',FModiDate=getdate() Where FTemplateID='" & EasyFC.SQLEncode(Code) & "'")

                    Cnn.CommitTrans()
                Catch ex As Exception
                    Cnn.RollbackTrans()
                    MsgBox("新建模板错误，信息：" & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End Try

                Dim MyTpl2 As New frmBillDesigner
                MyTpl2.MdiParent = MainWin
                ModBillDesign.LoadTemplate(MyTpl2, Code, Cnn)
                MyTpl2.Show()
            ' A menu link is a single FClass -1 row with no layout, so it is inserted without a
            ' transaction and no designer is opened.
            Case RadioButton3.Checked
                Code = Trim(txtTemplateID.Text)
                Name = Trim(txtTemplateName.Text)
                If Code = "" Then
                    MsgBox("请输入菜单代码！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateID.Focus()
                    Exit Sub
                End If
                If InStr(Code, "'") > 0 Or InStr(Code, " ") > 0 Then
                    MsgBox("代码中不能有空格、单引号之类的字符！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateID.Focus()
                    Exit Sub
                End If
                If Name = "" Then
                    MsgBox("请输入菜单名称！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
                    txtTemplateName.Focus()
                    Exit Sub
                End If
                If EasyUser.IsUnique(Cnn, "t_m_form", "FTemplateID", Code, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的菜单代码已存在或者已被其它模块使用！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
                    txtTemplateID.Focus()
                    Exit Sub
                End If

                ' The row's position is computed the same way as for templates, but here it goes
                ' straight into the insert.
                I = Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_m_form where FParentID=" & txtParentCode.Value(True))
                ' FSourceString stores the picked "Kind:Id" value (empty for the blank entry),
                ' FUserSourceString stores the typed URL, and FMultiData stores the batch checkbox
                ' as 1 or 0.
                MySQL = "Insert Into t_m_form(FIndex,FTemplateID,FTemplateName,FComment,FClass,FParentID,FSourceString,FUserSourceString,FMultiData,FVisible,FProtect,FModiDate)values(" & I & ",'" & EasyFC.SQLEncode(Code) & "','" & EasyFC.SQLEncode(Name) & "','" & EasyFC.SQLEncode(txtComment.Text) & "',-1," & txtParentCode.Value(True) & ",'" & EasyFC.SQLEncode(cmbCommand.SelectedValue & "") & "','" & EasyFC.SQLEncode(Trim(txtURL.Text)) & "'," & IIf(chkMenuBatchVisible.Checked, 1, 0) & ",1,0,getdate())"
                Cnn.Execute(MySQL)
        End Select

        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmBillTemplateNew_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter moves focus to the next control forward. It passes tabStopOnly False, includes
        ' nested controls and wraps from the last control to the first.
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If
    End Sub

    Private Sub cmbBasicClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBasicClass.SelectedIndexChanged
        ' The code and name boxes are shared, so they are overwritten only while basic-data mode
        ' is active.
        If RadioButton2.Checked Then
            txtTemplateID.Text = cmbBasicClass.SelectedValue
            txtTemplateName.Text = cmbBasicClass.SelectedItem
        End If
    End Sub

    Private Sub cmbCommand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCommand.SelectedIndexChanged
        If RadioButton3.Checked Then
            ' Choosing the blank entry clears the code and name and unlocks the URL box. Choosing
            ' a real command fills both boxes from it, then clears and locks the URL, so a saved
            ' link carries either a command or a URL.
            If cmbCommand.SelectedIndex = 0 Then
                txtTemplateID.Text = ""
                txtTemplateName.Text = ""
                txtURL.Enabled = True
            Else
                txtTemplateID.Text = cmbCommand.SelectedValue
                txtTemplateName.Text = cmbCommand.SelectedItem
                txtURL.Text = ""
                txtURL.Enabled = False
            End If
        End If
    End Sub

    Private Sub btnSelCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelCommand.Click
        Dim MyFrm As frmNvgLayerCommand

        MyFrm = New frmNvgLayerCommand
        ' The picker's result is converted into the same "Kind:Id" form used for cmbCommand's item
        ' values, so selecting by value finds the matching entry.
        MyFrm.SelType = "MainMenu"

        If MyFrm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' An empty CommandID selects by the value "", which is the value given to the blank
            ' entry.
            If MyFrm.CommandID = "" Then
                cmbCommand.SelectedValue = ""
            Else
                cmbCommand.SelectedValue = MyFrm.CommandType & ":" & MyFrm.CommandID
            End If
        End If

        MyFrm.Dispose()
        MyFrm = Nothing
    End Sub

    Private Sub cmbCommand_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCommand.SelectedValueChanged
        ' The batch checkbox applies to any value except a "Template-List:" entry, which is
        ' already the batch view of a template.
        If cmbCommand.SelectedValue = "" Then
            chkMenuBatchVisible.Visible = True
        Else
            Dim I As Integer
            ' InStr is 1-based and Left keeps the colon. For "Template-List:A1" the colon is at
            ' 14, so Left gives "Template-List:" and the box is unchecked and hidden; for
            ' "Template:A1" Left gives "Template:" and the box stays visible.
            I = InStr(cmbCommand.SelectedValue, ":")
            If I > 0 AndAlso Strings.Left(cmbCommand.SelectedValue, I) = "Template-List:" Then
                chkMenuBatchVisible.Checked = False
                chkMenuBatchVisible.Visible = False
            Else
                chkMenuBatchVisible.Visible = True
            End If
        End If
    End Sub
End Class
