Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.FC
Imports Easy.Win.EasyPrint

Partial Module ModRefreshData
#Region " 刷新数据 "

#Region " 报表3刷新代码 "

    Public Sub BuildReport3Grid(ByVal ReportID As String, ByVal SrcSystemID As Integer, ByVal SourceString As String, ByVal Grid As EasyGrid, ByVal Parameters As ParameterCollection, ByVal FilterSQL As String, ByVal BasicFilter As String, ByVal AllowSetGrid As Boolean, ByVal AttachDynID As String, ByVal AllowSetGridColFooter As Boolean)
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim S As String
        Dim Row As DataRow
        Dim DT As DataTable
        Dim TempI() As Integer '临时存放
        Dim MergeCol As Integer
        Dim MI As Integer
        Dim ReportCnn As EasyDBConnection
        Dim CntCnn As EasyDBConnection
        Dim DynSystemID As Integer
        Dim LastBoolMerge As Boolean
        Dim Kw_NewDyn As Integer
        Dim NewGridCol As EasyGrid.Column

        Dim SrcID As Integer

        ModRefreshData.Parameters = Parameters
        ModRefreshData.FilterSQL = FilterSQL
        ModRefreshData.BasicFilter = BasicFilter

        If SrcSystemID = 0 Then
            ReportCnn = CnnAccount
        Else
            ReportCnn = EasyUser.BuildSrcConnection(CnnMain, SrcSystemID)
        End If

        Dim BoolMerge As Boolean '存在可以合并的行列
        ' BoolMerge is true when t_r_ud_grid_col has any column row with a non-empty FFieldName
        ' for this report. It gates the whole dynamic-column phase below. It also sets the last
        ' argument of SetGrid: Not BoolMerge. Quotes in ReportID are doubled so the value stays
        ' inside the SQL literal.
        BoolMerge = CnnMain.GetSingleValue("Select count(*) from t_r_ud_grid_col Where FReportID='" & Replace(ReportID, "'", "''") & "' And FFieldName<>''") > 0

        Grid.BatchEditItemValue = True

        '先删除动态行
        Dim TRowCount As Integer
        ' TRowCount counts the configured rows for the report. When it is zero, rows are neither
        ' cleaned up before the fill nor expanded after it.
        TRowCount = CnnMain.GetSingleValue("Select count(*) from t_r_ud_grid_row Where FReportID='" & Replace(ReportID, "'", "''") & "'")
        If TRowCount > 0 Then
            For I = 0 To Grid.Rows.Count - 1
                If I < Grid.Rows.Count Then
                    If Grid.Rows(I).Tag IsNot Nothing Then
                        ' Rows flagged Dynamic are copies added by the dynamic-row phase below, so
                        ' each refresh removes them before the copies are built again.
                        If Grid.Rows(I).Tag.Dynamic Then
                            Grid.Rows.Delete(I)
                            I = I - 1
                        Else
                            ' Template rows get back every cell whose column name is a key in
                            ' RowInfo.OriginalItemValue. This undoes values written into them on
                            ' an earlier refresh.
                            For J = 0 To Grid.Cols.Count - 1
                                If CType(Grid.Rows(I).Tag, RowInfo).OriginalItemValue.Contains(Grid.Cols(J).Name) Then
                                    Grid.Item(I, J) = Grid.Rows(I).Tag.OriginalItemValue(Grid.Cols(J).Name)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        If BoolMerge Then
            ' Each configured field name that matches a grid column tags that column "1". The
            ' removal pass below uses this marker.
            DT = CnnMain.GetDataTable("Select FFieldName from t_r_ud_grid_col Where FReportID='" & Replace(ReportID, "'", "''") & "' And FFieldName<>''")
            For Each Row In DT.Rows
                I = Grid.Cols.IndexOf(Row("FFieldName"))
                If I >= 0 Then
                    Grid.Cols(I).Tag = "1"
                End If
            Next
            '重新设置列中FieldName=""并且tag=""的不显示的列

            For I = 0 To Grid.Cols.Count - 1
                If I < Grid.Cols.Count Then
                    If Grid.Cols(I).FieldName <> "" AndAlso Grid.Cols(I).Tag = "" Then
                        Grid.Cols.Remove(I)
                        I = I - 1
                    Else
                        Grid.Cols(I).Tag = ""
                    End If
                End If
            Next

            '先处理动态列
            Dim DynSourceName As String
            Dim DB_TT As DataTable

            Dim SouceStr As String
            Dim BeginS As Integer
            I = 0
            Do While I <= Grid.Cols.Count - 1
                DynSourceName = Grid.Cols(I).DB_ColumnInfo
                If DynSourceName <> "" Then
                    ' An optional "$code$" prefix picks another data source. For "$AB$select 1",
                    ' InStr(2, s, "$") is 4, so Mid(s, 2, 2) gives the code "AB" for the
                    ' t_DBSource lookup, and Mid(s, 5) leaves "select 1". An unknown code
                    ' (FSystemID 0) falls back to the report connection.
                    If Left(DynSourceName, 1) = "$" AndAlso InStr(2, DynSourceName, "$") >= 2 Then
                        DynSystemID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(DynSourceName, 2, InStr(2, DynSourceName, "$") - 2), "'", "''") & "'")
                        If DynSystemID > 0 Then
                            CntCnn = EasyUser.BuildSrcConnection(CnnMain, DynSystemID)
                        Else
                            CntCnn = ReportCnn
                        End If
                        DynSourceName = Mid(DynSourceName, InStr(2, DynSourceName, "$") + 1)
                    Else
                        CntCnn = ReportCnn
                    End If
                    '设好参数
                    DynSourceName = SetPara(DynSourceName, Parameters, FilterSQL, BasicFilter, False)
                    '设好系统变量
                    DynSourceName = EasyWhere.SetSysPara(DynSourceName)

                    ' Only connections opened for the prefix are closed and disposed. ReportCnn
                    ' stays open for the later phases.
                    DB_TT = CntCnn.GetDataTable(DynSourceName)
                    If CntCnn IsNot ReportCnn Then
                        CntCnn.Close()
                        CntCnn.Dispose()
                        CntCnn = Nothing
                    End If
                    '取出可以合并标题的列

                    LastBoolMerge = False
                    MergeCol = 0
                    ReDim TempI(0)
                    TempI(0) = I
                    For BeginS = 0 To Grid.Rows.Count - 1
                        Grid.Item(BeginS, I) = ""
                    Next
                    Grid.Cols(I).Caption = Grid.Cols(I).DB_SrcTable

                    ' Following columns join the group while their DB_ColumnInfo resolves to the
                    ' same SQL and they share DB_Descript and DB_SrcField with the first column.
                    ' An empty DB_ColumnInfo or any difference ends the group.
                    For MI = I + 1 To Grid.Cols.Count - 1
                        SouceStr = Grid.Cols(MI).DB_ColumnInfo
                        If SouceStr = "" Then
                            Exit For
                        End If
                        SouceStr = SetPara(SouceStr, Parameters, FilterSQL, BasicFilter, False)
                        SouceStr = EasyWhere.SetSysPara(SouceStr)

                        If SouceStr <> DynSourceName OrElse Grid.Cols(MI).DB_Descript _
                        <> Grid.Cols(TempI(0)).DB_Descript OrElse Grid.Cols(MI).DB_SrcField _
                        <> Grid.Cols(TempI(0)).DB_SrcField Then
                            Exit For
                        End If
                        MergeCol = MergeCol + 1
                        ReDim Preserve TempI(MergeCol)
                        TempI(MergeCol) = MI
                        Grid.Cols(MI).Caption = Grid.Cols(MI).DB_SrcTable
                    Next

                    ' For each result row, the first pass reuses the template columns themselves.
                    ' Each later pass inserts copies. If DB_TT is empty, the group keeps its
                    ' cleared values and DB_SrcTable captions.
                    For BeginS = 0 To DB_TT.Rows.Count - 1
                        For MI = 0 To MergeCol
                            If LastBoolMerge Then
                                '添加一列,格式跟第一列一样
                                Kw_NewDyn = TempI(MI) + BeginS * (MergeCol + 1)
                                NewGridCol = Grid.Cols.Insert(Kw_NewDyn)
                                ' A copy's FieldName is the template's FieldName plus "_" and the
                                ' result row number, for example "Amt_2". DB_FilterIndex records
                                ' the same number.
                                NewGridCol.FieldName = Grid.Cols(TempI(MI)).FieldName & "_" & BeginS
                                NewGridCol.FieldType = Grid.Cols(TempI(MI)).FieldType
                                NewGridCol.TextAlign = Grid.Cols(TempI(MI)).TextAlign
                                NewGridCol.Width = Grid.Cols(TempI(MI)).Width
                                NewGridCol.Format = Grid.Cols(TempI(MI)).Format

                                NewGridCol.Footer1 = Grid.Cols(TempI(MI)).Footer1
                                NewGridCol.Footer2 = Grid.Cols(TempI(MI)).Footer2
                                NewGridCol.AllowMerging = Grid.Cols(TempI(MI)).AllowMerging
                                ' A copy inherits DB_SourceString only when it starts with "select
                                ' " and contains "[]". Other templates' sources are not copied.
                                If LCase(Left(Grid.Cols(TempI(MI)).DB_SourceString, 7)) = "select " AndAlso _
                                InStrRev(Grid.Cols(TempI(MI)).DB_SourceString, "[]") > 0 Then
                                    NewGridCol.DB_SourceString = Grid.Cols(TempI(MI)).DB_SourceString
                                End If

                                NewGridCol.Visible = Grid.Cols(TempI(MI)).Visible
                                NewGridCol.Visible2 = NewGridCol.Visible
                                NewGridCol.DB_VisibleExpress = Grid.Cols(TempI(MI)).DB_VisibleExpress
                                NewGridCol.DB_FilterIndex = BeginS
                                '复制样式
                                For K = 0 To Grid.Rows.Count - 1
                                    Grid.Cell(K, NewGridCol.Index).Style = Grid.Cell(K, TempI(MI)).Style
                                Next
                            Else
                                Kw_NewDyn = I + MI
                            End If
                            NewGridCol = Grid.Cols(Kw_NewDyn)
                            '写入数据
                            NewGridCol.Name = Grid.Cols(TempI(MI)).FieldName & DB_TT.Rows(BeginS)(Grid.Cols(TempI(MI)).DB_SrcField)
                            NewGridCol.DB_FilterAttachFilter = Grid.Cols(TempI(MI)).FieldName

                            ' Editable expressions are adapted to this copy through SetDymExpress,
                            ' using the result row number.
                            If Grid.Cols(TempI(MI)).DB_EditableExpress <> "" Then
                                NewGridCol.Expression = SetDymExpress(Grid.Cols(TempI(MI)).DB_EditableExpress, BeginS)
                            End If
                            '继承上面的行信息
                            Dim DKP As Integer
                            ' Cell tags are copied so per-cell source strings from the template
                            ' also apply to the copy.
                            For DKP = 0 To Grid.Rows.Count - 1
                                Grid.Cell(DKP, Kw_NewDyn).Tag = Grid.Cell(DKP, TempI(MI)).Tag
                            Next

                            '按照Descript和SrcTable循环取字段的值,反写入原SrcField的信息
                            Dim Str As String = ""
                            ' The caption is a "|"-separated list, one part per header level.
                            ' Without "|" in DB_Descript, blank parts of DB_SrcTable are filled
                            ' with the DB_Descript field of this result row. An empty DB_SrcTable
                            ' gives one blank per fixed row. For example, "Sales|" becomes
                            ' "Sales|<value>".
                            If InStr(Grid.Cols(TempI(MI)).DB_Descript, "|") = 0 Then
                                Dim SA() As String
                                If Grid.Cols(TempI(MI)).DB_SrcTable = "" Then
                                    ReDim SA(Grid.FlexGrid.Rows.Fixed - 1)
                                Else
                                    SA = Split(Grid.Cols(TempI(MI)).DB_SrcTable, "|")
                                End If
                                For J = 0 To SA.Length - 1
                                    If SA(J) = "" Then
                                        SA(J) = DB_TT.Rows(BeginS)(Grid.Cols(TempI(MI)).DB_Descript)
                                    End If
                                    Str = Str & IIf(J > 0, "|", "") & SA(J)
                                Next
                            Else
                                ' When DB_Descript has "|", each fixed header row J uses part J of
                                ' DB_Descript. A part naming a result column is replaced by that
                                ' row's value. A part that names no column is used as literal
                                ' text. A blank or missing part falls back to part J of
                                ' DB_SrcTable.
                                Dim DA() As String
                                Dim SA() As String
                                DA = Split(Grid.Cols(TempI(MI)).DB_SrcTable, "|")
                                SA = Split(Grid.Cols(TempI(MI)).DB_Descript, "|")
                                For J = 0 To Grid.FlexGrid.Rows.Fixed - 1
                                    Dim DStr As String = ""
                                    If J < DA.Length Then
                                        DStr = DA(J)
                                    Else
                                        DStr = ""
                                    End If
                                    If J < SA.Length Then
                                        If SA(J) <> "" Then
                                            If DB_TT.Columns.IndexOf(SA(J)) >= 0 Then
                                                Str = Str & IIf(J > 0, "|", "") & DB_TT.Rows(BeginS)(SA(J))
                                            Else
                                                Str = Str & IIf(J > 0, "|", "") & SA(J)
                                            End If
                                        Else
                                            Str = Str & IIf(J > 0, "|", "") & DStr
                                        End If
                                    Else
                                        Str = Str & IIf(J > 0, "|", "") & DStr
                                    End If
                                Next
                            End If
                            NewGridCol.Caption = Str
                            ' DB_AttachFilter keeps the raw DB_SrcField value of this result row
                            ' for this column.
                            NewGridCol.DB_AttachFilter = DB_TT.Rows(BeginS)(Grid.Cols(TempI(MI)).DB_SrcField)

                        Next
                        LastBoolMerge = True
                    Next

                    DB_TT.Dispose()
                    DB_TT = Nothing
                    I = I + MergeCol + 1
                Else
                    I = I + 1
                End If
            Loop
            '再根据保存的用户设置方案设置网格属性,如列位置大小，标题等
            If AllowSetGrid Then
                ' The saved layout key is "EasyReport-" plus ReportID, with "-" and AttachDynID
                ' appended only when AttachDynID is not empty. It is applied after expansion, so
                ' it sees the final column set.
                EasyUser.ReadGridSetting(Grid, "EasyReport-" & ReportID & IIf(AttachDynID = "", "", "-") & AttachDynID, False, AllowSetGridColFooter, False, False, False, False)
            End If
            For I = 0 To Grid.Cols.Count - 1
                ' Sum and avg expressions are rebuilt by SetSumExpress against the expanded grid,
                ' so they can cover the inserted columns.
                If Grid.Cols(I).DB_EditableExpress <> "" AndAlso _
                   (InStr(LCase(Grid.Cols(I).DB_EditableExpress), "sum(") > 0 Or _
                   InStr(LCase(Grid.Cols(I).DB_EditableExpress), "avg(") > 0) Then
                    Grid.Cols(I).Expression = SetSumExpress(Grid.Cols(I).DB_EditableExpress, Grid)
                End If
            Next I
        End If
        If Trim(SourceString) <> "" Then    '原有的数据源 
            '先处理静态行
            If LCase(Left(SourceString, 16)) = "storedprocedure:" Then
                Dim PA As New EasyDBConnection.ParameterCollection
                For I = 0 To Parameters.Count - 1
                    If Left(Parameters(I).Name, 1) = "@" Then
                        PA.Add(Parameters(I).Name, Parameters(I).Value, SqlDbType.VarChar)
                    End If
                Next I
                DT = ReportCnn.ExecuteProcedureWithResult(SourceString, PA)
                SetGrid(Grid, ReportID, 2, DT, Parameters, Not BoolMerge)
                Grid.Fill(DT, False, False, True)
            Else
                ' The "queryid:" form takes its SQL from MiriBex.GetQuerySQL, using the text after
                ' the 8-character prefix.
                If LCase(Left(SourceString, 8)) = "queryid:" Then
                    S = MiriBex.GetQuerySQL(Mid(SourceString, 9), 1)
                Else
                    S = SourceString
                End If
                '设好参数
                S = SetPara(S, Parameters, FilterSQL, BasicFilter, False)
                '设好系统变量
                S = EasyWhere.SetSysPara(S)
                ' Only the first "@" left after substitution is replaced by FilterSQL. For
                ' example, "select * from T where @" with FilterSQL "X=1" becomes "select * from T
                ' where X=1".
                I = InStr(S, "@")
                If I > 0 Then
                    S = Left(S, I - 1) & FilterSQL & Mid(S, I + 1)
                End If
                DT = New DataTable
                ReportCnn.GetDataTable(DT, S)

                SetGrid(Grid, ReportID, 2, DT, Parameters, Not BoolMerge)
                Grid.Fill(DT, False, False, True)
                DT.Dispose()
                DT = Nothing
            End If
            ' The grid is detached from the filled table once Fill has copied the data.
            Grid.DataSource = Nothing
        End If
        If TRowCount > 0 Then
            '再处理动态行
            Dim DynSourceString As String
            I = 0
            Dim TotalRowOffset As Integer = 0
            ' Dynamic rows mirror the column logic. Consecutive rows whose DynamicSourceString
            ' resolves to the same SQL form a group, and each result row after the first adds a
            ' copy of the whole group.
            Do While I < Grid.Rows.Count
                If Grid.Rows(I).Tag IsNot Nothing Then
                    DynSourceString = Grid.Rows(I).Tag.DynamicSourceString
                    If DynSourceString <> "" Then
                        If Left(DynSourceString, 1) = "$" AndAlso InStr(2, DynSourceString, "$") >= 2 Then
                            DynSystemID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(DynSourceString, 2, InStr(2, DynSourceString, "$") - 2), "'", "''") & "'")
                            If DynSystemID > 0 Then
                                CntCnn = EasyUser.BuildSrcConnection(CnnMain, DynSystemID)
                            Else
                                CntCnn = ReportCnn
                            End If
                            DynSourceString = Mid(DynSourceString, InStr(2, DynSourceString, "$") + 1)
                        Else
                            CntCnn = ReportCnn
                        End If
                        '设好参数
                        DynSourceString = SetPara(DynSourceString, Parameters, FilterSQL, BasicFilter, False)
                        '设好系统变量
                        DynSourceString = EasyWhere.SetSysPara(DynSourceString)

                        DT = CntCnn.GetDataTable(DynSourceString)
                        If CntCnn IsNot ReportCnn Then
                            CntCnn.Close()
                            CntCnn.Dispose()
                            CntCnn = Nothing
                        End If
                        '取出可以合并标题的列

                        LastBoolMerge = False
                        MergeCol = 0
                        ReDim TempI(0)
                        TempI(0) = I
                        Dim TN As String
                        For J = I + 1 To Grid.Rows.Count - 1
                            TN = Grid.Rows(J).Tag.DynamicSourceString
                            If TN = "" Then
                                Exit For
                            End If
                            TN = SetPara(TN, Parameters, FilterSQL, BasicFilter, False)
                            TN = EasyWhere.SetSysPara(TN)

                            If TN <> DynSourceString Then
                                Exit For
                            End If
                            MergeCol = MergeCol + 1

                            ReDim Preserve TempI(MergeCol)
                            TempI(MergeCol) = J
                        Next

                        For J = 0 To DT.Rows.Count - 1
                            For MI = 0 To MergeCol
                                If LastBoolMerge Then
                                    '添加一行,格式跟第一列一样
                                    Dim NewGridRow As EasyGrid.RowCollection.Row
                                    ' New rows go at TempI(MI) + J*(MergeCol+1), always below the
                                    ' templates. Their RowInfo is marked Dynamic, which is how the
                                    ' cleanup at the top removes them on the next refresh.
                                    Kw_NewDyn = TempI(MI) + J * (MergeCol + 1)
                                    NewGridRow = Grid.Rows.Add(Kw_NewDyn)
                                    Dim RI As New RowInfo
                                    RI.SourceString = Grid.Rows(TempI(MI)).Tag.SourceString
                                    RI.Dynamic = True

                                    ' SrcRow is the template index minus TotalRowOffset.
                                    ' TotalRowOffset is the running total of (result rows − 1)
                                    ' over earlier row groups.
                                    RI.SrcRow = TempI(MI) - TotalRowOffset
                                    RI.DynRowGroup = MergeCol + 1
                                    RI.DynGroupIndex = J

                                    NewGridRow.Tag = RI
                                    For K = 0 To Grid.Cols.Count - 1
                                        Grid.Cell(Kw_NewDyn, K).Tag = Grid.Cell(TempI(MI), K).Tag
                                        ' Values, cell tags and styles are copied from the
                                        ' template row before the result values are written over
                                        ' the matching columns.
                                        Grid.Item(Kw_NewDyn, K, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = Grid.Item(TempI(MI), K, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        Grid.Cell(Kw_NewDyn, K).Style = Grid.Cell(TempI(MI), K).Style
                                    Next
                                Else
                                    Kw_NewDyn = I + MI
                                    ' The first pass keeps the template row itself and records its
                                    ' own index as SrcRow, along with the result row number.
                                    Grid.Rows(Kw_NewDyn).Tag.SrcRow = TempI(MI)
                                    Grid.Rows(Kw_NewDyn).Tag.DynGroupIndex = J
                                End If
                                ' Only grid columns whose FieldName equals a result column name
                                ' receive a value. Other cells keep the template's content.
                                For K = 0 To Grid.Cols.Count - 1
                                    If DT.Columns.IndexOf(Grid.Cols(K).FieldName) >= 0 Then
                                        Grid.Item(Kw_NewDyn, K) = DT.Rows(J)(Grid.Cols(K).FieldName)
                                    End If
                                Next
                            Next
                            LastBoolMerge = True
                        Next
                        If DT.Rows.Count > 1 Then
                            TotalRowOffset = TotalRowOffset + DT.Rows.Count - 1
                        End If
                        DT.Dispose()
                        DT = Nothing
                        I = I + MergeCol + 1
                    Else
                        I = I + 1
                    End If
                Else
                    I = I + 1
                End If
            Loop
        End If
        '处理行的整行设置
        For I = 0 To Grid.Rows.Count - 1
            If Grid.Rows(I).Tag IsNot Nothing Then
                S = Grid.Rows(I).Tag.SourceString
                If S = "" Then Continue For
                If Left(S, 1) = "$" AndAlso InStr(2, S, "$") >= 2 Then
                    SrcID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(S, 2, InStr(2, S, "$") - 2), "'", "''") & "'")
                    If SrcID > 0 Then
                        CntCnn = EasyUser.BuildSrcConnection(CnnMain, SrcID)
                    Else
                        CntCnn = ReportCnn
                    End If
                    S = Mid(S, InStr(2, S, "$") + 1)
                Else
                    CntCnn = ReportCnn
                End If
                '设好参数
                S = SetPara(S, Parameters, FilterSQL, BasicFilter, False)
                S = SetColPara(S, Grid, I, 0)
                '设好系统变量
                S = EasyWhere.SetSysPara(S)
                '再读数据
                DT = CntCnn.GetDataTable(S)
                If CntCnn IsNot ReportCnn Then
                    CntCnn.Close()
                    CntCnn.Dispose()
                    CntCnn = Nothing
                End If
                '把值写入网格
                For J = 0 To DT.Columns.Count - 1
                    ' A result column named like a grid column sets that cell from the first
                    ' result row, or "" when there are no rows.
                    If Grid.Cols.IndexOf(DT.Columns(J).ColumnName) >= 0 Then

                        If DT.Rows.Count > 0 Then
                            Grid.Item(I, DT.Columns(J).ColumnName) = DT.Rows(0)(J)
                        Else
                            Grid.Item(I, DT.Columns(J).ColumnName) = ""
                        End If
                    ElseIf J Mod 2 = 0 AndAlso DT.Columns.Count Mod 2 = 0 Then
                        For K = 0 To DT.Rows.Count - 1
                            MI = Grid.Cols.IndexOf(DT.Rows(K)(J))
                            If MI >= 0 Then
                                Grid.Item(I, MI) = DT.Rows(K)(J + 1)
                            Else
                                Grid.Item(I, MI) = ""
                            End If
                        Next
                    End If
                Next
            End If
        Next
        ' Column sources are run per column. The first pass, with row 0 as context, decides
        ' between a keyed bulk load and one scalar query per row.
        For I = 0 To Grid.Cols.Count - 1
            S = Grid.Cols(I).DB_SourceString
            If S = "" Then Continue For
            If Left(S, 1) = "$" AndAlso InStr(2, S, "$") >= 2 Then
                SrcID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(S, 2, InStr(2, S, "$") - 2), "'", "''") & "'")
                If SrcID > 0 Then
                    CntCnn = EasyUser.BuildSrcConnection(CnnMain, SrcID)
                Else
                    CntCnn = ReportCnn
                End If
                S = Mid(S, InStr(2, S, "$") + 1)
            Else
                CntCnn = ReportCnn
            End If
            '设好参数
            S = SetPara(S, Parameters, FilterSQL, BasicFilter, False)
            '设好系统变量
            S = EasyWhere.SetSysPara(S)
            For K = 0 To Grid.Rows.Count - 1
                If K = 0 Then
                    DT = CntCnn.GetDataTable(SetColPara(S, Grid, K, I))
                    If DT.Columns.Count = 2 AndAlso Grid.Cols.IndexOf(DT.Columns(0).ColumnName) >= 0 Then
                        For J = 0 To DT.Rows.Count - 1
                            MI = Grid.FindRow(DT.Rows(J)(0), 0, DT.Columns(0).ColumnName, False, True, True)
                            If MI >= 0 Then Grid.Item(MI, I) = DT.Rows(J)(1)
                        Next
                        Exit For
                    ElseIf DT.Columns.Count > 2 AndAlso Grid.Cols.IndexOf(DT.Columns(0).ColumnName) >= 0 Then
                        For J = 0 To DT.Rows.Count - 1
                            MI = Grid.FindRow(DT.Rows(J)(0), 0, DT.Columns(0).ColumnName, False, True, True)
                            If MI >= 0 Then
                                For L = 1 To DT.Columns.Count - 1
                                    If EasyFC.IsNull(DT.Rows(J)(L), "", "", False) <> Nothing AndAlso Grid.Cols.IndexOf(DT.Rows(J)(L)) >= 0 Then
                                        Grid.Item(MI, DT.Rows(J)(L)) = DT.Rows(J)(L + 1)
                                    End If
                                Next
                            End If
                        Next
                        Exit For
                    End If
                End If
                ' Any other result shape falls through to one GetSingleValue per row, using
                ' SetColPara with row K and column I.
                Grid.Item(K, I) = CntCnn.GetSingleValue(SetColPara(S, Grid, K, I))
            Next K

            ' An alternate connection is closed only after all rows of the column have been
            ' queried.
            If CntCnn IsNot ReportCnn Then
                CntCnn.Close()
                CntCnn.Dispose()
                CntCnn = Nothing
            End If
        Next I
        ' Per-cell sources run last and overwrite earlier values. Text starting with "select " is
        ' run as a scalar query, and anything else is evaluated by CalOperationFc.
        For I = 0 To Grid.Rows.Count - 1
            For J = 0 To Grid.Cols.Count - 1
                If Grid.Cell(I, J).Tag IsNot Nothing Then
                    S = Grid.Cell(I, J).Tag.SourceString
                    If S = "" Then Continue For
                    If Left(S, 1) = "$" AndAlso InStr(2, S, "$") >= 2 Then
                        SrcID = CnnMain.GetSingleValue("Select FSystemID from t_DBSource Where FSystemCode='" & Replace(Mid(S, 2, InStr(2, S, "$") - 2), "'", "''") & "'")
                        If SrcID > 0 Then
                            CntCnn = EasyUser.BuildSrcConnection(CnnMain, SrcID)
                        Else
                            CntCnn = ReportCnn
                        End If
                        S = Mid(S, InStr(2, S, "$") + 1)
                    Else
                        CntCnn = ReportCnn
                    End If
                    '设好参数
                    S = SetPara(S, Parameters, FilterSQL, BasicFilter, False)
                    '设好系统变量
                    S = EasyWhere.SetSysPara(S)
                    If LCase(Left(Trim(S), 7)) = "select " Then
                        Grid.Item(I, J) = CntCnn.GetSingleValue(SetColPara(S, Grid, I, J))
                    Else
                        Grid.Item(I, J) = CalOperationFc(SetColPara(S, Grid, I, J))
                    End If
                    If CntCnn IsNot ReportCnn Then
                        CntCnn.Close()
                        CntCnn.Dispose()
                        CntCnn = Nothing
                    End If
                End If
            Next
        Next
        ' Cell expressions run only for reports without a main source. The module's Grid and
        ' ExeCellExpress are set for the call and reset afterwards.
        If Trim(SourceString) = "" Then
            ExeCellExpress = True
            ModRefreshData.Grid = Grid
            ExecuteCellExpress(Grid, -1, -1)
            ModRefreshData.Grid = Nothing
            ExeCellExpress = False
        End If
        ' Recalculation comes after every data phase, so expressions see the final values.
        Grid.ReCalculate()
        ' ReportCnn is disposed only when it was built here for SrcSystemID. When SrcSystemID is 0
        ' it is the shared CnnAccount and is left open.
        If SrcSystemID > 0 Then
            ReportCnn.Dispose()
            ReportCnn = Nothing
        End If
    End Sub

#End Region

#End Region
End Module
