Imports Easy.Win.EasyWhere

''' <summary>
''' Opening the report windows and the helpers the report routines share.
''' </summary>
Module ModReport

    ''' <summary>
    ''' Opens report ReportID (t_r_main) in a report window. The filters and initial parameter
    ''' values are handed to the window, which reads the report's definition when it loads.
    ''' Modeless windows are returned: shown owned by Owner (a form), inside Owner (a panel or
    ''' other control), or as a child of MdiParent; a modal window is shown and Nothing returned.
    ''' FormBound (a Rectangle) places the window.
    ''' </summary>
    Public Function ShowReport(ByVal ReportID As String, _
                        Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, _
                        Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.None, _
                        Optional ByVal FilterSQLInitFixed As String = Nothing, _
                        Optional ByVal FilterDescInitFixed As String = Nothing, _
                        Optional ByVal FilterSQLInitTemp As String = Nothing, _
                        Optional ByVal FilterDescInitTemp As String = Nothing, _
                        Optional ByVal ParametersInit As ParameterCollection = Nothing, _
                        Optional ByVal FilterProjID As String = Nothing, _
                        Optional ByVal AttachDynID As String = Nothing, _
                        Optional ByVal ReportTitle As String = Nothing, _
                        Optional ByVal CheckViewable As Boolean = True, _
                        Optional ByVal FormBound As Object = Nothing, _
                        Optional ByVal Owner As Object = Nothing, _
                        Optional ByVal FormBorderStyle As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable, _
                        Optional ByVal MaximizeBox As Boolean = True, _
                        Optional ByVal MinimizeBox As Boolean = True, _
                        Optional ByVal ShowInTaskbar As Boolean = True) As Form
        If ReportID = "" Then Return Nothing
        If CnnMain.GetSingleValue("Select count(*) from t_r_main Where FReportID='" & Replace(ReportID, "'", "''") & "'") = 0 Then
            MsgBox("无效的报表代码：" & ReportID & "！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If
        If CheckViewable AndAlso Not EasyUser.CheckEnabledReport(ReportID, True, 0) Then Return Nothing

        Dim Form As New ReportForm
        With Form
            .ReportID = ReportID
            .RetrieveAfterOpen = RetrieveAfterOpen
            .FilterSQLInitFixed = IIf(FilterSQLInitFixed Is Nothing, "", FilterSQLInitFixed)
            .FilterDescInitFixed = IIf(FilterDescInitFixed Is Nothing, "", FilterDescInitFixed)
            .FilterSQLInitTemp = IIf(FilterSQLInitTemp Is Nothing, "", FilterSQLInitTemp)
            .FilterDescInitTemp = IIf(FilterDescInitTemp Is Nothing, "", FilterDescInitTemp)
            .ParametersInit = ParametersInit
            .FilterProjID = IIf(FilterProjID Is Nothing, "", FilterProjID)
            .AttachDynID = IIf(AttachDynID Is Nothing, "", AttachDynID)
            If ReportTitle <> "" Then .ReportTitle = ReportTitle
            .FormBorderStyle = FormBorderStyle
            .MaximizeBox = MaximizeBox
            .MinimizeBox = MinimizeBox
            .ShowInTaskbar = ShowInTaskbar
            If TypeOf FormBound Is System.Drawing.Rectangle Then
                .StartPosition = FormStartPosition.Manual
                .Bounds = CType(FormBound, System.Drawing.Rectangle)
            End If
        End With

        If Modal = FormShowConstants.vbModal Then
            Form.ShowInTaskbar = False
            Form.ShowDialog()
            Form.Dispose()
            Return Nothing
        End If

        If Owner Is Nothing AndAlso Not MdiParent Is Nothing Then
            If TypeOf MdiParent Is Form Then
                Form.MdiParent = MdiParent
            Else
                Owner = MdiParent
            End If
        End If
        If Owner Is Nothing Then
            Form.Show()
        ElseIf TypeOf Owner Is Form Then
            Form.ShowInTaskbar = False
            Form.Show(CType(Owner, Form))
        ElseIf TypeOf Owner Is Control AndAlso Not HasTabPages(Owner) Then
            ' Inside a panel the window fills it.
            Form.TopLevel = False
            Form.FormBorderStyle = FormBorderStyle.None
            Form.Dock = DockStyle.Fill
            CType(Owner, Control).Controls.Add(Form)
            Form.Show()
        Else
            ' A tabbed container (the main menu's document tabs) takes the window as a page.
            If Not StatusBarStatePanel Is Nothing Or Not StatusBarHelpPanel Is Nothing Then Form.StatusStrip1.Visible = False
            Owner.TabPages.Add(Form)
        End If
        Return Form
    End Function

    ''' <summary>Opens report ReportID with its filter scheme FilterProjID applied.</summary>
    Public Function ShowReport(ByVal ReportID As String, ByVal FilterProjID As String, ByVal Modal As FormShowConstants, ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum) As Form
        Return ShowReport(ReportID, Modal, RetrieveAfterOpen, FilterProjID:=FilterProjID)
    End Function

    Private Function HasTabPages(ByVal Owner As Object) As Boolean
        Try
            Return Owner.TabPages IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Subtotal rows of the report's grid for the listed fields (MiriBex's UpdateSubtotal).</summary>
    Public Sub UpdateSubtotal(ByVal Form As ReportForm, ByVal Grid As EasyGrid, ByVal SubtotalFields As String, ByVal SubtotalTexts As String)
        If SubtotalFields = "" Then Exit Sub
        Easy.Win.MiriBex.ModFunctionLibs.UpdateSubtotal(Grid, SubtotalFields, SubtotalTexts)
    End Sub

    ''' <summary>A report title with [节点] replaced by the text of the tree's selected node.</summary>
    Public Function ReplaceNodeText(ByVal Text As String, ByVal Tree As TreeView) As String
        If Text Is Nothing Then Return ""
        Dim NodeText As String = ""
        If Tree IsNot Nothing AndAlso Tree.SelectedNode IsNot Nothing Then NodeText = Tree.SelectedNode.Text
        Return Replace(Text, "[节点]", NodeText)
    End Function

    ''' <summary>
    ''' Columns for the data of a report: with CreateCols, a grid column for every column of Data
    ''' the grid lacks, captioned as the report's definition names it (query fields for style 0,
    ''' procedure columns for 1, user table columns for 2).
    ''' </summary>
    Public Sub SetGrid(ByVal Grid As EasyGrid, ByVal ReportID As String, ByVal ReportStyle As Integer, ByVal Data As DataTable, ByVal Parameters As ParameterCollection, ByVal CreateCols As Boolean)
        If Data Is Nothing OrElse Not CreateCols Then Exit Sub
        Dim Captions As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Dim dt As DataTable = Nothing
        Try
            Select Case ReportStyle
                Case 0
                    dt = CnnMain.GetDataTable("Select FCaption,FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end from t_r_sql_query_field where FQueryID='" & Replace(ReportID, "'", "''") & "' And FQueryType=0")
                Case 1
                    dt = CnnMain.GetDataTable("Select * from t_r_sp_colset Where FReportID='" & Replace(ReportID, "'", "''") & "'")
                Case Else
                    dt = CnnMain.GetDataTable("Select * from t_r_ud_grid_col Where FReportID='" & Replace(ReportID, "'", "''") & "'")
            End Select
        Catch ex As Exception
        End Try
        If dt IsNot Nothing Then
            If dt.Columns.IndexOf("FFieldName") >= 0 AndAlso dt.Columns.IndexOf("FCaption") >= 0 Then
                For Each r As DataRow In dt.Rows
                    Dim Name As String = EasyFC.IsNull(r("FFieldName"), "", "", False)
                    If Name <> "" AndAlso Not Captions.ContainsKey(Name) Then Captions(Name) = EasyFC.IsNull(r("FCaption"), "", "", False)
                Next
            End If
            dt.Dispose()
        End If
        For Each c As DataColumn In Data.Columns
            If Grid.Cols.IndexOf(c.ColumnName, False) >= 0 Then Continue For
            Dim col As EasyGrid.Column = Grid.Cols.Add()
            col.Name = c.ColumnName
            col.FieldName = c.ColumnName
            col.FieldType = GetColFieldType(c.DataType)
            Dim Caption As String = IIf(Captions.ContainsKey(c.ColumnName), Captions(c.ColumnName), "")
            col.Caption = IIf(Caption = "", c.ColumnName, Caption)
            If col.FieldType = EasyGrid.Column.FieldTypeEnum.Numeric Then col.TextAlign = EasyGrid.Column.AlignEnum.Right
        Next
    End Sub

    Private Function GetColFieldType(ByVal DataType As Type) As EasyGrid.Column.FieldTypeEnum
        Select Case Type.GetTypeCode(DataType)
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return EasyGrid.Column.FieldTypeEnum.Numeric
            Case TypeCode.DateTime
                Return EasyGrid.Column.FieldTypeEnum.Date
            Case TypeCode.Boolean
                Return EasyGrid.Column.FieldTypeEnum.Boolean
            Case Else
                If DataType Is GetType(Byte()) Then Return EasyGrid.Column.FieldTypeEnum.Image
                Return EasyGrid.Column.FieldTypeEnum.String
        End Select
    End Function

    ''' <summary>The SQL of a query (report queries are type 0, custom queries 1), as MiriBex builds it.</summary>
    Public Function GetQuerySQL(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Return MiriBex.GetQuerySQL(Cnn, QueryID, QueryType)
    End Function

    ''' <summary>
    ''' The data related to a record: the query ClassID of QueryType (a basic item class's or a
    ''' bill template's query) read for the rows whose KeyFieldName is KeyValue, in a window owned
    ''' by OwnerForm. Returns the window, or Nothing when the query has no SQL.
    ''' </summary>
    Public Function ShowRelationData(ByVal QueryType As Integer, ByVal ClassID As String, ByVal KeyValue As Object, ByVal OwnerForm As Form, ByVal SrcObject As Object, ByVal KeyFieldName As String) As Form
        Dim SQL As String = ""
        Try
            SQL = MiriBex.GetQuerySQL(CnnMain, ClassID, QueryType)
        Catch ex As Exception
        End Try
        If SQL = "" Then
            MsgBox(EasyUser.GetLanguageText("Report.ModReport.Prompt1", "没有定义关联数据！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If
        If KeyFieldName = "" Then KeyFieldName = "FID"
        Dim Value As String = IIf(IsDBNull(KeyValue) OrElse KeyValue Is Nothing, "", CStr(KeyValue))
        SQL = "Select a.* from (" & SQL & ") a Where a." & KeyFieldName & "='" & Replace(Value, "'", "''") & "'"

        Dim Form As New Form
        Dim Grid As New EasyGrid
        Grid.Dock = DockStyle.Fill
        Form.Controls.Add(Grid)
        Form.Text = EasyUser.GetLanguageText("Report.ModReport.RelationData", "关联数据") & "-" & Value
        Form.Size = New System.Drawing.Size(640, 400)
        Form.StartPosition = FormStartPosition.CenterParent
        EasyUser.SetSkin(Form)
        Grid.Connection = CnnAccount
        Try
            Grid.Fill(SQL, True)
        Catch ex As Exception
            Form.Dispose()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End Try
        If OwnerForm IsNot Nothing Then
            Form.ShowInTaskbar = False
            Form.Show(OwnerForm)
        Else
            Form.Show()
        End If
        Return Form
    End Function

End Module
