''' <summary>
''' A dialog that finds other templates whose fields point back at the current bill or basic-data
''' template, and copies the rows the user picks into a grid the caller supplies. The caller must
''' set TemplateID, Type and RelDataGrid before the form is shown: Type decides which tables are
''' searched, and every added row is stamped with TemplateID and Type. The bill tab is filled when
''' the form loads. The basic-data, report and query tabs are filled the first time each is
''' selected, and each grid's Tag records that it has been loaded. The Add button copies the
''' selected rows of the current tab into RelDataGrid and skips rows it already holds.
''' </summary>
Public Class frmAddReport
    Friend TemplateID As String
    ''' <summary>
    ''' Besides choosing the lookup table, Type picks the key field that references must point at:
    ''' FBillID for bills, FID for basic data.
    ''' </summary>
    Friend Type As Short  '0=单据、1=基础资料
    ''' <summary>
    ''' This is the target of btnAdd_Click; this form only adds rows to it and never removes any.
    ''' </summary>
    Friend RelDataGrid As Win.EasyGrid

    Private Function SqlText(ByVal value As Object) As String
        ' Appending "" turns Nothing into an empty string, and each single quote is doubled so the
        ' value can sit inside a quoted SQL literal, e.g. a'b becomes a''b.
        Return CStr(value & "").Replace("'", "''")
    End Function

    Private Sub LoadBillTemplate()
        Dim sql As String
        Dim dt As DataTable
        Dim dtTemp As DataTable
        Dim dr As DataRow
        Dim drTemp As DataRow
        Dim tableName As String

        ' The table the current template writes to is the table other templates must name as their
        ' source.
        If Type = 0 Then
            tableName = Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & SqlText(TemplateID) & "'")
        Else
            tableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & SqlText(TemplateID) & "'")
        End If
        ' Without a table name nothing can reference this template, so GridBill is left unfilled.
        If tableName = "" Then
            Return
        End If
        ' This finds header controls of other visible bill or basic-data forms whose source is
        ' this table's key. FGridID=-1 marks a header-level link, and the constant columns give dt
        ' the same shape as the grid-column rows appended below.
        sql = "Select FClass=case b.FClass When 0 then '单据' else '基础资料' end,FTemplateID='" & SqlText(TemplateID) & "',a.FTemplateID as FRelTemplateID,a.FFieldName as FRelFieldName,b.FTemplateName as FRelTemplateName,FText=b.FTemplateName,FGridID=-1,FDispGridID=-1,FGridName='',FDispGridName='' " _
        & "From t_m_ctl_base a Inner Join t_m_form b On a.FTemplateID=b.FTemplateID where a.FSrcTable='" & SqlText(tableName) & "' And a.FSrcField='" & IIf(Type = 0, "FBillID", "FID") & "'" _
        & " And a.FUpdate=1 And a.FFieldName<>'' And a.FTemplateID<>'" & SqlText(TemplateID) & "' And b.FVisible=1 And (b.FClass=0 or b.FClass=1)"
        dt = Cnn.GetDataTable(sql)

        ' This gets the grid columns, rather than header controls, in other templates that
        ' reference the same table and key field.
        dtTemp = Cnn.GetDataTable("Select FTemplateID,FFieldName,FGridID from t_m_ctl_gridcol where FSrcTable='" & SqlText(tableName) & "' And FSrcField='" & IIf(Type = 0, "FBillID", "FID") & "'" _
        & " And FFieldName<>'' And FUpdate=1 And FTemplateID<>'" & SqlText(TemplateID) & "'")
        Dim drForm As DataRow
        Dim str As String
        Dim bMulti As Boolean
        Dim gridName As String
        Dim drGrid As DataRow
        Dim sFilter As String
        For Each drTemp In dtTemp.Rows
            ' Only visible bill forms (FClass=0) are kept, so a grid column on a hidden or
            ' basic-data form adds no row.
            drForm = Cnn.GetSingleRow("Select FTemplateName,FUpdateTableName,FMultiData from t_m_form where FTemplateID='" & SqlText(drTemp("FTemplateID")) & "' And FVisible=1 And FClass=0")
            If drForm Is Nothing Then
                Continue For
            End If
            str = Trim(drForm("FUpdateTableName"))
            bMulti = drForm("FMultiData")
            If str = "" Then
                Continue For
            End If

            ' The compare ignores case and surrounding spaces, so the current template is dropped
            ' even when its ID is stored with different case or padding.
            If LCase(Trim(drTemp("FTemplateID"))) <> LCase(TemplateID) Then
                ' The grid must write to its own table and allow updates; otherwise the column is
                ' skipped.
                sFilter = "Select FUpdateTableName,FDescript=isnull(FDescript,'') from t_m_ctl_grid where FTemplateID='" & SqlText(drTemp("FTemplateID")) & "' And FGridID=" & drTemp("FGridID") & " And FUpdateTableName<>'' And FAllowUpdate>=1"
                drGrid = Cnn.GetSingleRow(sFilter)
                If drGrid Is Nothing Then
                    Continue For
                End If

                gridName = drGrid("FUpdateTableName")
                If gridName <> "" Then
                    dr = dt.NewRow
                    dr("FClass") = "单据"
                    dr("FTemplateID") = TemplateID
                    dr("FRelTemplateID") = drTemp("FTemplateID")
                    dr("FRelTemplateName") = drForm("FTemplateName")
                    dr("FRelFieldName") = drTemp("FFieldName")
                    ' The display text joins the form name and grid description: form "Order" with
                    ' grid description "Lines" gives "Order-Lines", and an empty description gives
                    ' just "Order".
                    dr("FText") = drForm("FTemplateName") & IIf(drGrid("FDescript") <> "", "-" & drGrid("FDescript"), "")
                    dr("FGridID") = drTemp("FGridID")
                    ' When the grid has no description, its update table name is used as its
                    ' label.
                    dr("FGridName") = IIf(drGrid("FDescript") <> "", drGrid("FDescript"), drGrid("FUpdateTableName"))
                    dr("FDispGridID") = -1
                    dr("FDispGridName") = ""
                    dt.Rows.Add(dr)
                End If
            End If
        Next

        GridBill.Fill(dt, False, False, True)
    End Sub

    Private Sub LoadBasicTemplate()
        Dim drBasic As DataRow
        ' This looks up the table behind the current item class; if the class is not found,
        ' GridBasic stays empty.
        drBasic = Cnn.GetSingleRow("Select FName,FSQLTableName from t_ItemClass Where FItemClassId='" & SqlText(TemplateID) & "'")
        If drBasic Is Nothing Then Return
        Dim tempTableName As String
        Dim name As String
        tempTableName = drBasic("FSQLTableName")
        ' This lists properties of visible item classes whose source is that table's FID column.
        ' Every row is a header-level link with no grid.
        name = "Select FClass='基础资料',FTemplateID='" & SqlText(TemplateID) & "',a.FItemClassID as FRelTemplateID,a.FSQLColumnName as FRelFieldName,b.FName as FRelTemplateName,FText=b.FName,FGridID=-1,FDispGridID=-1,FGridName='',FDispGridName='' " _
        & "From t_ItemPropDesc a Inner Join t_ItemClass b On a.FItemClassID=b.FItemClassID where a.FSrcTable='" & SqlText(tempTableName) & "'" _
        & " And a.FSrcField='FID' And b.FVisible=1"

        Dim dt As DataTable
        dt = Cnn.GetDataTable(name)

        GridBasic.Fill(dt, False, False, True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim i As Integer
        ' Tabs 0 and 1 hold field-level links, so duplicates are matched on class, template and
        ' field. Tabs 2 and 3 are matched on class and template only.
        Select Case Me.TabControl1.SelectedIndex
            Case 0, 1
                Dim grid As Win.EasyGrid
                If Me.TabControl1.SelectedIndex = 0 Then
                    grid = GridBill
                Else
                    grid = GridBasic
                End If
                For i = 0 To grid.Rows.Count - 1
                    If grid.Rows(i).Selected Then
                        ' FindRow returning -1 means no existing row matches, so selecting an
                        ' already-listed link adds nothing.
                        If RelDataGrid.FindRow("FClass", grid.Item(i, "FClass"), "FRelTemplateID", grid.Item(i, "FRelTemplateID"), "FRelFieldName", grid.Item(i, "FRelFieldName")) = -1 Then
                            With RelDataGrid.Rows.Add()
                                .Item("FClass") = grid.Item(i, "FClass")
                                .Item("FType") = Type 'FType
                                .Item("FTemplateID") = TemplateID   'FTemplateID 
                                .Item("FRelTemplateID") = grid.Item(i, "FRelTemplateID")
                                .Item("FRelTemplateName") = grid.Item(i, "FRelTemplateName")
                                .Item("FText") = grid.Item(i, "FRelTemplateName")
                                .Item("FGridID") = grid.Item(i, "FGridID")   'FGridID
                                .Item("FDispGridID") = grid.Item(i, "FDispGridID")
                                ' The source column FGridName is written into the target column
                                ' FRelGridName, so the two grids use different names for it.
                                .Item("FRelGridName") = grid.Item(i, "FGridName")
                                .Item("FDispGridName") = grid.Item(i, "FDispGridName")
                                .Item("FRelFieldName") = grid.Item(i, "FRelFieldName") ' 传递字段名
                                .Item("FFilter") = ""
                            End With
                        End If
                    End If
                Next i
            Case 2, 3
                Dim grid As Win.EasyGrid
                If Me.TabControl1.SelectedIndex = 2 Then
                    grid = GridReport
                Else
                    grid = GridQuery
                End If
                For i = 0 To grid.Rows.Count - 1
                    If grid.Rows(i).Selected Then
                        ' Report and query rows have no field name, so a template can be added
                        ' only once per class.
                        If RelDataGrid.FindRow("FClass", grid.Item(i, "FClass"), "FRelTemplateID", grid.Item(i, "FRelTemplateID")) = -1 Then
                            With RelDataGrid.Rows.Add()
                                .Item("FClass") = grid.Item(i, "FClass")
                                .Item("FType") = Type 'FType
                                .Item("FTemplateID") = TemplateID   'FTemplateID 
                                .Item("FRelTemplateID") = grid.Item(i, "FRelTemplateID")
                                .Item("FRelTemplateName") = grid.Item(i, "FRelTemplateName")
                                .Item("FText") = grid.Item(i, "FRelTemplateName")
                                ' Reports and queries are not tied to a grid, so both grid IDs
                                ' take the -1 "none" marker.
                                .Item("FGridID") = -1   'FGridID
                                .Item("FDispGridID") = -1
                            End With
                        End If
                    End If
                Next i
        End Select
    End Sub

    Private Sub frmAddReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The connection must be assigned before LoadBillTemplate fills the grid.
        GridBill.Connection = Cnn
        LoadBillTemplate()
        ' The bill grid is loaded here, so the tab-change handler has no case for tab 0.
        GridBill.Tag = "Loaded"
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case Me.TabControl1.SelectedIndex
            Case 1
                ' An unset Tag compares equal to "", so each tab is loaded once, the first time it
                ' is selected, and later visits keep what the user sees.
                If GridBasic.Tag = "" Then
                    GridBasic.Connection = Cnn
                    LoadBasicTemplate()
                    GridBasic.Tag = "Loaded"
                End If
            Case 2
                If GridReport.Tag = "" Then
                    GridReport.Connection = Cnn
                    GridReport.Retrieve()
                    GridReport.Tag = "Loaded"
                End If
            Case 3
                If GridQuery.Tag = "" Then
                    GridQuery.Connection = Cnn
                    GridQuery.Retrieve()
                    GridQuery.Tag = "Loaded"
                End If
        End Select
    End Sub

End Class
