' Handles the parameter-definition grid of the report style form. It fills drop-down lists and
' blocks edits in GridParas cells based on other columns of the same row. When the source table
' column changes, it derives the lookup fields and a source query, and it opens editor dialogs on
' cell buttons or F2. Parameter definitions can be read from or written to a separate .para file
' through a Jet OLE DB connection, and the report itself is saved inside a transaction on the
' shared Cnn connection. Grid edits and imports set Edited, and only a committed save clears it.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.Input
Imports Easy.Win.EasyFC

Partial Public Class FrmReportStyle1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the combo list of the column about to be edited each time, because the choices
    ''' depend on FSrcTable, FDataType, FVisible or FFastFilter of that same row.
    ''' </summary>
    Private Sub GridParas_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        With GridParas
            Select Case e.Col
                Case .Cols.IndexOf("FDefaultValue", True)
                    ' With no source table only the built-in @ macros are offered; every list
                    ' starts with a blank entry so the default value can be cleared.
                    Dim vTable As String = Trim(GridParas.Item(e.Row, "FSrcTable"))
                    If vTable = "" Then
                        .Cols(e.Col).ComboList = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                    ElseIf UCase(Strings.Left(vTable, 5)) = "LIST:" Then
                        Dim lstr As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                        ' Mid is 1-based, so starting at position 6 drops exactly the five
                        ' characters of "LIST:".
                        vTable = Mid(vTable, 6)
                        Dim vI As Integer
                        For vI = 1 To GetSubStringN(vTable, "|")
                            lstr += "|" + GetSubString(GetSubString(vTable, "|", CType(vI, Short)), ";", 1)
                        Next
                        .Cols(e.Col).ComboList = lstr
                    Else
                        Dim vDT As DataTable
                        Dim vSQL As String = "|@MonthStart|@MonthEnd|@PeriodStart|@PeriodEnd|@Year|@Month|@Date|@LoginUserID|@LoginUserName|@LoginEmployeeID|@LoginEmployeeName"
                        ' For a table source, the row's stored FSourceString query runs on Cnn
                        ' each time this cell is edited, and the FFilterField value of every
                        ' returned row is appended after the macros.
                        vDT = Cnn.GetDataTable(.Item(e.Row, "FSourceString"))
                        Dim vI As Integer
                        For vI = 0 To vDT.Rows.Count - 1
                            vSQL = vSQL & "|" & vDT.Rows(vI).Item(.Item(e.Row, "FFilterField"))
                        Next
                        .Cols(e.Col).ComboList = vSQL
                    End If
                ' FEditMask choices follow FDataType: types 1 and 2 get numeric masks, 3 gets
                ' date/time format names, and any other type clears the list.
                Case .Cols.IndexOf("FEditMask", True)
                    Dim vType As Object

                    vType = GridParas.Item(e.Row, "FDataType")

                    If vType = 1 OrElse vType = 2 Then
                        .Cols(e.Col).ComboList = "|#.##|###"
                    ElseIf vType = 3 Then
                        .Cols(e.Col).ComboList = "|ShortDate|LongDate|ShortDateShortTime|ShortDateLongTime|LongDateShortTime|LongDateLongTime|" + _
                                                 "MediumDate|ShortTime|MediumTime|LongTime|DateAndTimeGMT|LongDateTimeGMT|" + _
                                                 "DateTimeSortable|GMTSortable|YearAndMonth|MonthAndDay"
                    Else
                        .Cols(e.Col).ComboList = ""
                    End If
                ' Must-input and fast-filter flags cannot be edited on a hidden row (FVisible =
                ' 0). ItemChanged also resets both flags when FVisible becomes 0, so the two
                ' handlers keep them off together.
                Case .Cols.IndexOf("FMustInput", True), .Cols.IndexOf("FFastFilter", True)
                    If GridParas.Item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' Operator choices narrow with FDataType: type 1 has ten entries, type 2 drops two
                ' of them, type 3 keeps six and type 4 only one. For any other type the column
                ' keeps whatever list it had before.
                Case .Cols.IndexOf("FOperator", True)
                    Dim vType As Object = Me.GridParas.Item(e.Row, "FDataType")
                    If vType = 1 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|相似|不相似|包括|不包括"
                    ElseIf vType = 2 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于|包括|不包括"
                    ElseIf vType = 3 Then
                        .Cols(e.Col).ComboList = "等于|大于|大于等于|小于|小于等于|不等于"
                    ElseIf vType = 4 Then
                        .Cols(e.Col).ComboList = "等于"
                    End If
                Case .Cols.IndexOf("FStyle", True)
                    If GridParas.Item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                ' FFastStyle is editable only while the row is marked as a fast filter.
                Case .Cols.IndexOf("FFastStyle", True)
                    If GridParas.Item(e.Row, "FFastFilter") = 0 Then
                        e.Cancel = True
                    End If
                Case Else

            End Select

        End With
    End Sub

    ''' <summary>
    ''' Both style columns open the same modal fast style editor on the whole grid. Type is set to 1
    ''' only for FStyle, so FFastStyle leaves the editor's own default Type.
    ''' </summary>
    Private Sub GridParas_CellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        Select Case e.Col
            Case Me.GridParas.Cols.IndexOf("FStyle", True), Me.GridParas.Cols.IndexOf("FFastStyle", True)
                Dim vForm As New frmFastStyleEditor
                If Me.GridParas.Cols.IndexOf("FStyle", True) = e.Col Then
                    vForm.Type = 1
                End If
                vForm.Grid = Me.GridParas
                vForm.ShowDialog()
                vForm.Dispose()
                vForm = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Any edit in the parameter grid marks the report as having unsaved changes, which only
    ''' cmdSave_Click clears after a commit.
    ''' </summary>
    Private Sub GridParas_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Edited = True
    End Sub

    ''' <summary>
    ''' Keeps dependent columns consistent with the changed cell; Edited is set whichever column
    ''' changed, not only the two handled here.
    ''' </summary>
    Private Sub GridParas_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        Select Case e.Col
            Case GridParas.Cols.IndexOf("FVisible", True)
                If e.NewValue = 0 Then
                    GridParas.Item(e.Row, "FMustInput") = 0
                    GridParas.Item(e.Row, "FFastFilter") = 0
                End If
            ' A new FSrcTable value rewrites the lookup settings: filter field, stored field,
            ' display field, column layout and source query. These writes call Item without a row
            ' index.
            Case GridParas.Cols.IndexOf("FSrcTable", True)
                Dim vStr As String
                With GridParas
                    ' An empty value clears all five lookup settings, so no stale query remains
                    ' for BeforeEdit to run.
                    If Easy.Win.EasyFC.IsNull(e.NewValue, "", "", False) = "" Then
                        .Item(, "FFilterField") = ""
                        .Item(, "FSrcField") = ""
                        .Item(, "FDisplayField") = ""
                        .Item(, "FColumnInfo") = ""
                        .Item(, "FSourceString") = ""
                    ElseIf UCase(Strings.Left(Trim(e.NewValue), 5)) = "LIST:" Then
                        vStr = Mid(Trim(e.NewValue), 6)
                        ' The number of ";" parts in the first list item picks the layout. One
                        ' part means the item text is both stored and shown as FName. Two parts
                        ' mean the first is stored as a hidden FID and the second shown as FName.
                        ' Any other count only shows a message pointing to F2 and keeps the
                        ' previous fields, though FSourceString is still set to the list text.
                        Select Case GetSubStringN(GetSubString(vStr, "|", 1), ";")
                            Case 1
                                .Item(, "FFilterField") = "FName"
                                .Item(, "FSrcField") = "FName"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                            Case 2
                                .Item(, "FFilterField") = "FName"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                            Case Else
                                MsgBox("过多或过少的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                        End Select
                        .Item(, "FSourceString") = e.NewValue
                    Else
                        ' A table's layout is chosen by the FType of the row selected in
                        ' cmbSrcTable_Para. Types 1 and 4 read FID, FCode and FName from the
                        ' table, and type 2 does the same filtered by FTypeID = FSrcFilter. Type 3
                        ' reads bills by FBillID and FBillNo, with an FBillType filter only when
                        ' FSrcFilter is not empty. Other FType values leave the fields unchanged.
                        Select Case cmbSrcTable_Para.Field("FType")
                            Case 1, 4
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Order by FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            ' FType 1.5 ignores the chosen table name and lists t_Item rows with
                            ' FDetail = 1, ordered by item class index and then code.
                            Case 1.5 '导入的项目数据
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item " & _
                                            "left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID " & _
                                            "Where t_Item.FDetail=1 " & _
                                            "Order by t_ItemClass.FIndex,t_Item.FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 2
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Where FTypeID='" & cmbSrcTable_Para.Field("FSrcFilter") & "' Order by FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 3
                                .Item(, "FFilterField") = "FBillNo"
                                .Item(, "FSrcField") = "FBillID"
                                .Item(, "FDisplayField") = "FBillNo"
                                If cmbSrcTable_Para.Field("FSrcFilter") <> "" Then
                                    .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Where FBillType='" & cmbSrcTable_Para.Field("FSrcFilter") & "' Order by FBillNo"
                                Else
                                    .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Order by FBillNo"
                                End If
                                .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"
                        End Select
                    End If
                End With
        End Select
        Edited = True
    End Sub

    ''' <summary>
    ''' F2 commits the pending grid edit before opening the detailed source editor on the whole
    ''' grid. Afterwards it restarts editing at the same cell so the user returns to where they
    ''' were.
    ''' </summary>
    Private Sub cmbSrcTable_Para_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 Then
            GridParas.FinishEditing()
            Dim vFrm As New frmReportQueryFieldSrcEdit
            vFrm.pGrid = GridParas
            vFrm.ShowDialog()
            vFrm.Dispose()
            vFrm = Nothing
            GridParas.StartEditing(GridParas.Row, GridParas.Col)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the grid's parameters with the t_r_sql_para_field rows of a chosen .para file,
    ''' opened as a Jet database.
    ''' </summary>
    Private Sub cmdImportParas_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim vDia As New OpenFileDialog
        With vDia
            .DefaultExt = "para"
            .Filter = "参数定义文件(*.para)|*.para|所有文件(*.*)|*.*"
        End With
        Dim vFile As String
        If vDia.ShowDialog = Windows.Forms.DialogResult.OK Then
            vFile = vDia.FileName
            vDia.Dispose()
            vDia = Nothing
        Else
            vDia.Dispose()
            vDia = Nothing
            Exit Sub
        End If

        Dim vCnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        Try
            vCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                "User ID=Admin;Data Source=" & vFile
            vCnn.Open()

            With GridParas
                ' Existing rows are removed before filling, so afterwards the grid holds only the
                ' file's rows.
                .Rows.DeleteAll()
                .Connection = vCnn
                .Fill("Select * from t_r_sql_para_field Order by FIndex", False, False, False)
                Dim vI As Integer
                ' Each imported row is marked new-modified and bound to this report (FQueryID =
                ' ReportID, FQueryType = 0). A later save therefore writes them as new rows of
                ' this report, whatever query they came from.
                For vI = 0 To .Rows.Count - 1
                    .ItemState(vI) = ModifiedStateEnum.NewModified
                    .Item(vI, "FQueryType") = 0
                    .Item(vI, "FQueryID") = ReportID
                Next
            End With

            Edited = True

            vCnn.Dispose()
            vCnn = Nothing
            MsgBox("导入成功！", MsgBoxStyle.Information, "提示")

        Catch ex As Exception
            vCnn.Dispose()
            vCnn = Nothing
            MsgBox("导入参数定义错误，信息：" & ex.Message, MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Exports the parameters into a fresh Jet .para file. Any existing file is deleted, ADOX
    ''' creates an empty database, and CreateParaTable adds the tables. One t_r_sql_para header row
    ''' then records the report, and Update writes the grid rows.
    ''' </summary>
    Private Sub cmdExportParas_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim vDia As New SaveFileDialog
        With vDia
            .DefaultExt = "para"
            .FileName = ReportName
            .Filter = "参数定义文件(*.para)|*.para|所有文件(*.*)|*.*"
        End With

        Dim vFile As String
        If vDia.ShowDialog = Windows.Forms.DialogResult.OK Then
            vFile = vDia.FileName
            vDia.Dispose()
            vDia = Nothing
        Else
            vDia.Dispose()
            vDia = Nothing
            Exit Sub
        End If
        MainWin.stbState.Text = "正在导出参数定义..."
        Dim vFileObj As New FileInfo(vFile)
        ' ADOX Create fails when the target file already exists, which is why any earlier file is
        ' deleted first.
        If vFileObj.Exists Then vFileObj.Delete()

        Try
            Dim cat As ADOX.CatalogClass
            cat = New ADOX.CatalogClass
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & vFile & ";")
            cat = Nothing

        Catch ex As Exception
            ' If the database cannot be created, the method stops before any connection is opened.
            MsgBox("生成文件" & vFile & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            vFileObj = Nothing
            Exit Sub
        End Try
        Dim vCnn As New Easy.Win.EasyDBConnection(Win.EasyDBConnection.ConnectionTypeEnum.OleDB)
        ' Set once the rows' states are kept in Tag, so the Catch restores only those.
        Dim vStatesSaved As Boolean
        Try
            vCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                "User ID=Admin;Data Source=" & vFile
            vCnn.Open()
            CreateParaTable(vCnn)
            vCnn.Execute("Insert Into t_r_sql_para(FQueryID,FQueryType,FQueryName)" & _
                                    "Values('" & SQLEncode(ReportID) & "',1,'" & _
                                              SQLEncode(ReportName) & "')")
            With GridParas
                Dim vI As Integer
                For vI = 0 To .Rows.Count - 1
                    ' Every row is marked new-modified so Update inserts all of them into the
                    ' empty file. Each row's original state is kept in its Tag and restored
                    ' afterwards, so the form still knows which rows it must save to Cnn.
                    .Rows(vI).Tag = .ItemState(vI)
                    .ItemState(vI) = ModifiedStateEnum.NewModified
                Next
                vStatesSaved = True
                .Connection = vCnn
                .Update(False)
                For vI = 0 To .Rows.Count - 1
                    .ItemState(vI) = .Rows(vI).Tag
                Next
            End With
            ' The exported rows carry their in-grid FQueryType, so the file's copies are set to 1
            ' afterwards to match the header row.
            vCnn.Execute("Update t_r_sql_para_field Set FQueryType=1")
            vCnn.Dispose()
            vCnn = Nothing
            MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            vCnn.Dispose()
            vCnn = Nothing
            If vStatesSaved Then
                With GridParas
                    Dim vI As Integer
                    For vI = 0 To .Rows.Count - 1
                        .ItemState(vI) = .Rows(vI).Tag
                    Next
                End With
            End If
            MsgBox("导出参数定义出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        vFileObj = Nothing
        MainWin.stbState.Text = "就绪"
    End Sub

    ''' <summary>
    ''' Runs SaveReport on Cnn inside one transaction. On failure everything SaveReport wrote is
    ''' rolled back and Edited stays True, so the form still counts as unsaved.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        MainWin.stbState.Text = "正在保存报表..."
        Cnn.BeginTrans()
        Try
            SaveReport(Me, Cnn)
            Cnn.CommitTrans()
            Edited = False
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存报表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        MainWin.stbState.Text = "就绪"
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The visible-expression builder starts from the cell's current text. Only on OK is the
    ''' trimmed result stored and editing restarted; cancelling leaves the cell unchanged.
    ''' </summary>
    Private Sub GridField_CellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs)
        If e.Col = GridField.Cols.IndexOf("FVisibleExpress", True) Then
            Dim vDlg As New frmQueryColVisibleExpressBuilder

            vDlg.txtExpress.Text = GridField.Item(e.Row, e.Col)
            If vDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                GridField.Item(e.Row, e.Col) = Trim(vDlg.txtExpress.Text)
                GridField.StartEditing()
            End If
            vDlg.Dispose()
            vDlg = Nothing
        End If
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Export(Me)
    End Sub
End Class
