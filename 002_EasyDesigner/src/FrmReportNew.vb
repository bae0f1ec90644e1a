' Dialog that creates one new row in t_r_main as a menu node (style -1), a stored-procedure report
' (style 1) or another report style, placed under the parent code shown in txtParentCode. The Load
' handler fills the system, link-target and procedure lists, and the radio button's value decides
' which inputs are enabled and which columns btnOk_Click inserts. Changing the source system
' reloads the stored-procedure list from that system, or turns the procedure option off when the
' system is not SQL Server. On success the dialog closes with DialogResult OK, after LoadReport
' for non-menu styles.
Imports Easy.Win

Public Class FrmReportNew
    ''' <summary>
    ''' Parent node id: the caller sets it before showing the form, Load copies it into
    ''' txtParentCode, and btnOk_Click reads it back from there, so the user's edit in the picker
    ''' wins.
    ''' </summary>
    Friend ParentID As Integer

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim strReportID, strReportName, strComment As String
        Dim intIndex As Integer

        ' Every check below returns early with focus on the offending control, so nothing is
        ' written until all of them pass.
        Me.ParentID = txtParentCode.Value(True)
        strReportID = Trim(txtReportID.Text)
        strReportName = Trim(txtReportName.Text)
        strComment = Trim(txtComment.Text)
        If strReportID = "" Then
            MsgBox("报表代码不能空！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            txtReportID.Focus()
            Exit Sub
        End If
        ' Menu entries may contain colons because the IDs generated from cmbLinkReport look like
        ' "Report:R01-菜单"; other styles reject colons as well as both quote characters.
        If EasyRadioButton1.Value(True) <> -1 Then
            If InStr(strReportID, "'") > 0 Or InStr(strReportID, """") > 0 Or InStr(strReportID, ":") > 0 Then
                MsgBox("代码中不能有引号、冒号等字符！", MsgBoxStyle.Exclamation, "提示")
                txtReportID.Focus()
                Exit Sub
            End If
        Else
            If InStr(strReportID, "'") > 0 Or InStr(strReportID, """") > 0 Then
                MsgBox("代码中不能有引号等字符！", MsgBoxStyle.Exclamation, "提示")
                txtReportID.Focus()
                Exit Sub
            End If
        End If
        If strReportName = "" Then
            MsgBox("报表名称不能空！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            txtReportName.Focus()
            Exit Sub
        End If
        ' Report IDs must be unique for every style, while names are only checked for non-menu
        ' entries, so two menu nodes may share a caption.
        If EasyUser.IsUnique(Cnn, "t_r_main", "FReportID", strReportID, 1, , , "指定报表代码已存在！") = False Then
            txtReportID.Focus()
            Exit Sub
        End If
        If EasyRadioButton1.Value(True) <> -1 Then
            If EasyUser.IsUnique(Cnn, "t_r_main", "FReportName", strReportName, 1, , , "指定报表名称已存在！") = False Then
                txtReportName.Focus()
                Exit Sub
            End If
        End If
        Try
            ' The new row goes after its siblings: if the parent already holds FIndex 1, 2 and 3
            ' the result is 4, and an empty parent gives isnull(NULL,0)+1 = 1.
            intIndex = Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_r_main where FParentID=" & txtParentCode.Value(True))
            Select Case EasyRadioButton1.Value(True)
                Case -1 '菜单
                    ' A menu row stores the chosen link target ("Type:ID" or empty) in
                    ' FSourceString and the URL text in FFilterSQLDefault, and sets no FSystemID.
                    Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FSourceString,FFilterSQLDefault,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers)" _
                            & "values(" & intIndex & ",'" & EasyFC.SQLEncode(strReportID) & "','" & EasyFC.SQLEncode(strReportName) & "','" & EasyFC.SQLEncode(strComment) & "'," _
                            & EasyRadioButton1.Value(True) & "," & Me.ParentID & ",'" & EasyFC.SQLEncode(Convert.ToString(cmbLinkReport.SelectedValue)) & "','" _
                            & EasyFC.SQLEncode(Trim(txtURL.Text)) & "',1,1,1,'" & EasyFC.SQLEncode(Convert.ToString(UserID)) & "')")
                Case 1 '存储过程
                    ' This check sits inside the Try after the index query, but it still exits
                    ' before any insert runs.
                    If cmbSP.Text = "" Then
                        MsgBox("请选择存储过程！", MsgBoxStyle.Exclamation, "提示")
                        cmbSP.Focus()
                        Exit Sub
                    End If
                    ' The procedure name goes into FSourceString, and FSystemID records which data
                    ' source it belongs to, 0 meaning the current database.
                    Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FSourceString,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID)" _
                        & "values(" & intIndex & ",'" & EasyFC.SQLEncode(strReportID) & "','" & EasyFC.SQLEncode(strReportName) & "','" & EasyFC.SQLEncode(strComment) & "'," _
                        & EasyRadioButton1.Value(True) & "," & Me.ParentID & ",'" & EasyFC.SQLEncode(Convert.ToString(cmbSP.SelectedItem)) & "',1,1,1,'" & EasyFC.SQLEncode(Convert.ToString(UserID)) & "'," & cmbSystem.SelectedValue & ")")
                Case Else
                    Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID)" _
                    & "values(" & intIndex & ",'" & EasyFC.SQLEncode(strReportID) & "','" & EasyFC.SQLEncode(strReportName) & "','" & EasyFC.SQLEncode(strComment) & "'," _
                    & EasyRadioButton1.Value(True) & "," & Me.ParentID & ",1,1,1,'" & EasyFC.SQLEncode(Convert.ToString(UserID)) & "'," & cmbSystem.SelectedValue & ")")
            End Select
        Catch ex As Exception
            ' Any database error is shown to the user and keeps the dialog open with its inputs
            ' intact.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' Menu nodes (style -1) skip LoadReport; every other style opens the new report by its ID
        ' straight away.
        If EasyRadioButton1.Value(True) >= 0 Then
            LoadReport(Cnn, strReportID, False)
        End If
        Me.Close()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub FrmReportNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DR As DataRow
        Dim DT As DataTable

        ' Value 0 stands for the current database, and cmbSystem_SelectedIndexChanged treats it as
        ' such; active external sources follow in FIndex order.
        cmbSystem.AddItem("本系统", 0)
        DT = Cnn.GetDataTable("Select FSystemID,FSystemName from t_DBSource Where FActive=1 Order By FIndex")
        For Each DR In DT.Rows
            cmbSystem.AddItem(DR("FSystemName"), DR("FSystemID"))
        Next
        DT.Dispose()
        cmbSystem.SelectedIndex = 0

        txtParentCode.Connection = Cnn
        txtParentCode.Value(True) = Me.ParentID

        ' The first item, with no value, means no link. Each later value carries a type prefix
        ' (Report, UDF, Basic, Ass, Template, Template-List) followed by an ID, the same "Type:ID"
        ' form that btnSelCommand_Click builds.
        cmbLinkReport.AddItem("空白", Nothing)
        ' Only non-menu rows (FReportStyle <> -1) can be link targets, so one menu node cannot
        ' point at another.
        DT = Cnn.GetDataTable("select FReportID,FReportName from t_r_main Where FReportStyle<>-1 order by FParentID,FReportID")
        For Each DR In DT.Rows
            cmbLinkReport.AddItem(DR("FReportName"), "Report:" & DR("FReportID"))
        Next
        DT.Dispose()
        DT = Nothing

        DT = Cnn.GetDataTable("Select a.FCommandName,a.FCommandText from t_menu_tvw_udf_command a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='UDFCmd' Order by b.FCode,a.FIndex")
        For i As Integer = 0 To DT.Rows.Count - 1
            cmbLinkReport.AddItem(DT.Rows(i).Item("FCommandText"), "UDF:" & DT.Rows(i).Item("FCommandName"))
        Next
        DT.Dispose()

        DT = Cnn.GetDataTable("Select a.FSQLTableName,a.FName from t_ItemClass a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Basic' Order by b.FCode,a.FIndex")
        For i As Integer = 0 To DT.Rows.Count - 1
            cmbLinkReport.AddItem(DT.Rows(i).Item("FName"), "Basic:" & DT.Rows(i).Item("FSQLTableName"))
        Next
        DT.Dispose()

        DT = Cnn.GetDataTable("Select a.FTypeID,a.FName from t_SubMesType a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Ass' Order by b.FCode,a.FIndex")
        For i As Integer = 0 To DT.Rows.Count - 1
            cmbLinkReport.AddItem(DT.Rows(i).Item("FName"), "Ass:" & DT.Rows(i).Item("FTypeID"))
        Next
        DT.Dispose()

        ' Each bill template (FClass=0) gives two targets: the single form and a "-批量处理" entry
        ' whose prefix is Template-List.
        DT = Cnn.GetDataTable("Select a.FTemplateID,a.FTemplateName from t_m_form a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Bill' Where a.FClass=0 Order by b.FCode,a.FIndex")
        For i As Integer = 0 To DT.Rows.Count - 1
            cmbLinkReport.AddItem(DT.Rows(i).Item("FTemplateName"), "Template:" & DT.Rows(i).Item("FTemplateID"))
            cmbLinkReport.AddItem(DT.Rows(i).Item("FTemplateName") & "-批量处理", "Template-List:" & DT.Rows(i).Item("FTemplateID"))
        Next
        DT.Dispose()
        DT = Nothing

        cmbLinkReport.SelectedIndex = 0
        ' Starting at 0 leaves the link, URL and procedure inputs disabled until the user picks
        ' menu or stored procedure.
        EasyRadioButton1.Value(True) = 0
    End Sub

    Private Sub EasyRadioButton1_ValueChanged(ByVal sender As Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles EasyRadioButton1.ValueChanged
        ' Everything is reset to disabled or hidden first, so each style turns on only its own
        ' inputs; any value other than -1 or 1 leaves them all off.
        cmbLinkReport.Enabled = False
        btnSelCommand.Enabled = False
        cmbSP.Enabled = False
        lblURL.Visible = False
        txtURL.Visible = False
        Select Case EasyRadioButton1.Value(True)
            Case -1
                cmbLinkReport.Enabled = True
                btnSelCommand.Enabled = True
                lblURL.Visible = True
                txtURL.Visible = True
            Case 1
                cmbSP.Enabled = True
        End Select
    End Sub

    Private Sub FrmReportNew_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus forward, wrapping at the end and including nested controls and
            ' controls that are not tab stops.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If
    End Sub

    Private Sub cmbLinkReport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLinkReport.SelectedIndexChanged
        ' Choosing any real target overwrites the ID and name, for example value "Report:R01" with
        ' text "Sales" gives ID "Report:R01-菜单" and name "Sales". It also clears and locks the
        ' URL, since a menu node links either to a target or to a URL; going back to the blank
        ' item unlocks it.
        If cmbLinkReport.SelectedIndex > 0 Then
            txtReportID.Text = cmbLinkReport.SelectedValue & "-菜单"
            txtReportName.Text = cmbLinkReport.Text
            txtURL.Text = ""
            txtURL.Enabled = False
        Else
            txtURL.Enabled = True
        End If
    End Sub

    Private Sub btnSelCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelCommand.Click
        Dim FC As New frmNvgLayerCommand

        FC.SelType = "MainMenu"
        ' A cancelled picker leaves the selection unchanged; an empty CommandID clears it,
        ' otherwise the value is rebuilt in the same "Type:ID" form the list items use.
        If FC.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If FC.CommandID = "" Then
                cmbLinkReport.SelectedValue = ""
            Else
                cmbLinkReport.SelectedValue = FC.CommandType & ":" & FC.CommandID
            End If
        End If
        FC.Dispose()
        FC = Nothing
    End Sub

    Private Sub cmbSystem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSystem.SelectedIndexChanged
        ' The third radio button and cmbSP are re-enabled first, because an earlier non-SQL Server
        ' source may have disabled them; the branches below switch them off again if needed.
        EasyRadioButton1.RadioButtons(2).Enabled = True
        If EasyRadioButton1.Value(True) = 1 Then
            cmbSP.Enabled = True
        End If
        cmbSP.Items.Clear()
        If cmbSystem.SelectedValue = 0 Then
            Dim DT As DataTable, DR As DataRow
            ' Lists the stored procedures with category 0 from the current connection's
            ' sysobjects, sorted by name, and preselects the first when there is one.
            DT = Cnn.GetDataTable("select name from sysobjects where xtype='P' and category=0 order by name")
            For Each DR In DT.Rows
                cmbSP.Items.Add(DR("name"))
            Next
            If cmbSP.Items.Count > 0 Then cmbSP.SelectedIndex = 0
        Else
            Select Case Cnn.GetSingleValue("Select FDBType from t_DBSource Where FSystemID=" & cmbSystem.SelectedValue)
                Case "SQL Server"
                    Dim DT As DataTable, DR As DataRow, EasyDB As EasyDBConnection
                    ' A separate connection to the chosen source is opened only to list its
                    ' procedures; the Finally block closes and disposes it even if the query
                    ' throws.
                    EasyDB = EasyUser.BuildSrcConnection(Cnn, cmbSystem.SelectedValue)
                    Try
                        DT = EasyDB.GetDataTable("select name from sysobjects where xtype='P' and category=0 order by name")
                        For Each DR In DT.Rows
                            cmbSP.Items.Add(DR("name"))
                        Next
                        If cmbSP.Items.Count > 0 Then cmbSP.SelectedIndex = 0
                    Finally
                        EasyDB.Close()
                        EasyDB.Dispose()
                    End Try
                    EasyDB = Nothing
                Case Else
                    ' Sources that are not SQL Server cannot list procedures, so that option is
                    ' turned off, and a dialog already set to style 1 falls back to style 0.
                    cmbSP.Enabled = False
                    EasyRadioButton1.RadioButtons(2).Enabled = False
                    If EasyRadioButton1.Value(True) = 1 Then EasyRadioButton1.Value(True) = 0
            End Select
        End If
    End Sub
End Class
