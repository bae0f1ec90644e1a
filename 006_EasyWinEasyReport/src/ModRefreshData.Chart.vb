' Fills a C1Chart from the rows and columns of an EasyGrid report, using chart settings stored for
' each report. It first applies the chart type, 3D view and legend from a locally saved
' comma-separated setting. It then raises a form-level event, and if the handler marks it handled,
' nothing further is built. Otherwise it reads the report's row from t_r_main and works out the
' list of grid columns to chart. It then builds series, x-axis value labels and data labels in one
' of four layouts chosen by FChartDataBindType. At the end, the saved setting decides whether the
' data-attached labels are shown.
Imports C1.Win.C1Chart
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.

Partial Friend Module ModRefreshData


    ''' <summary>
    ''' Footer is used only in layout 1. There, -1 reads the current grid row and substitutes cell
    ''' values into the title, while 0 and 1 read each column's Footer1Value or Footer2Value and
    ''' drop bracketed names from the title instead.
    ''' </summary>
    Public Sub RefreshChartData(ByVal Form As ReportForm, ByVal ReportID As String, ByVal Chart As C1Chart, ByVal Grid As EasyGrid, Optional ByVal Footer As Integer = -1)
        '获取图形的参数
        Dim m_ChartPara As String
        Dim r As DataRow
        Dim i As Integer
        Dim colsname As String
        Dim colsnametemp As String
        Dim cols As String
        Dim l As Integer
        Dim n As Integer
        Dim s As String
        Dim c As Integer
        Dim TempStr As String
        Dim m_Val As Object
        Dim mTempScreen As String
        Dim FlagNext As Integer
        Dim k As Integer
        Dim RowTitle As String
        Dim SearchStr As String
        Dim ColName As String
        Dim ColCaption As String
        Dim mTitleCol As Integer
        Dim Series As ChartDataSeries
        Dim Series1 As ChartDataSeries  '多西列
        '读取上次保存的设置（如果曾经保存过）
        m_ChartPara = EasyUser.ReadLocalValue("EasyReport-" & ReportID & "-ChartPara", "")

        ' Field 1 of the saved setting is the chart type and field 2 switches 3D on. Fields 3 and
        ' 4 give depth and elevation, field 6 shows the legend when it is 1, and field 5 is read
        ' only at the end. Val reads a missing or non-numeric field as 0, so an absent field 2
        ' flattens the view and an absent field 6 hides the legend.
        If m_ChartPara <> "" Then
            Chart.ChartGroups.Group0.ChartType = CInt(Val(GetSubString(m_ChartPara, ",", 1)))

            If Val(GetSubString(m_ChartPara, ",", 2)) <> 0 Then
                Chart.ChartArea.PlotArea.View3D.Depth = CInt(Val(GetSubString(m_ChartPara, ",", 3)))
                Chart.ChartArea.PlotArea.View3D.Elevation = CInt(Val(GetSubString(m_ChartPara, ",", 4)))
            Else
                Chart.ChartArea.PlotArea.View3D.Depth = 0
            End If

            Chart.Legend.Visible = IIf(Val(GetSubString(m_ChartPara, ",", 6)) = 1, True, False)

        End If

        '加入事件触发
        Dim pe As New EventHandler.OnSetChartDataEventArgs
        pe.m_ReportID = ReportID
        pe.m_Grid = Grid
        pe.m_Chart = Chart

        ' When the handler sets Handled, the t_r_main lookup and the final label-visibility pass
        ' are both skipped. The saved type, 3D and legend settings above have already been applied
        ' by then.
        IEventHandler._OnSetChartData(Form, pe)

        If pe.Handled Then
            pe = Nothing
            Exit Sub
        End If
        pe = Nothing

        ' Single quotes in the report id are doubled so the value stays inside the SQL literal. If
        ' no row comes back, the existing series are not cleared and only the final visibility
        ' pass runs.
        r = CnnMain.GetSingleRow("Select * from t_r_main Where FReportID='" & Replace(ReportID, "'", "''") & "'")
        If Not r Is Nothing Then
            Chart.ChartArea.AxisX.Text = r.Item("FChartXText")
            Chart.ChartArea.AxisY.Text = r.Item("FChartYText")
            '其它列
            colsname = r.Item("FChartColsName")
            ' cols collects field names joined by "|", built from one of three forms of
            ' FChartColsName.
            cols = ""
            If colsname = "" Then
                ' With an empty setting, every visible numeric column is charted in grid order.
                For i = 0 To Grid.Cols.Count - 1
                    If Grid.Cols.Item(i).Visible And Grid.Cols.Item(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric Then
                        cols = cols & IIf(cols = "", "", "|") & Grid.Cols.Item(i).FieldName
                    End If
                Next
            ElseIf Mid(colsname, 1, 1) = "{" Then
                ' The range form is traced here. "{3-5}" gives n = Val("3-") = 3 and s = "5}", so
                ' Val gives c = 5. "{3-}" leaves s = "}", which runs to the last column.
                ' "{2-@cols-1}" gives s = "@cols-1}", and Mid(s, 7) = "1}" makes c = Count - 2.
                ' Hidden columns inside the range are skipped but do not end it.
                l = InStr(colsname, "-")
                n = CInt(Val(Mid(colsname, 2, l - 1)))
                s = Mid(colsname, l + 1, Len(colsname) - 1)
                If s = "}" Then
                    c = Grid.Cols.Count - 1
                Else
                    l = InStr(s, "@cols")
                    If l > 0 Then
                        c = CInt(Grid.Cols.Count - 1 - Val(Mid(s, l + 6)))
                    Else
                        c = CInt(Val(s))
                    End If
                End If
                For i = n To c
                    If Grid.Cols.Item(i).Visible Then
                        cols = cols & IIf(cols = "", "", "|") & Grid.Cols.Item(i).FieldName
                    End If
                Next
            Else
                ' Otherwise the setting is a "|" list. Entries containing * or ? are matched
                ' case-insensitively with Like against visible field names, so "amt*" would pick
                ' every visible field starting with amt. Plain names are appended without checking
                ' that the column exists or is visible.
                For i = 1 To GetSubStringN(colsname, "|")
                    TempStr = GetSubString(colsname, "|", i)
                    If InStr(TempStr, "*") > 0 Or InStr(TempStr, "?") > 0 Then
                        '如果是特殊字符，则循环增加
                        For c = 0 To Grid.Cols.Count - 1
                            If Grid.Cols.Item(c).Visible AndAlso LCase(Grid.Cols.Item(c).FieldName) Like LCase(TempStr) Then
                                cols = cols & IIf(cols = "", "", "|") & Grid.Cols.Item(c).FieldName
                            End If
                        Next c
                    Else
                        cols = cols & IIf(cols = "", "", "|") & TempStr
                    End If

                Next
            End If
            ' The meaning of this value depends on the layout. In layout 2 it names a column whose
            ' cells label the rows. In layouts 3 and 4 it is a "|" list of captions aligned by
            ' position with cols, where position 1 is never read.
            colsnametemp = r.Item("FChartColsCaption")
            ' Everything is cleared before building, so any Exit Sub further down leaves an empty
            ' chart.
            Chart.ChartGroups.Group0.ChartData.SeriesList.Clear()
            Chart.ChartLabels.LabelsCollection.Clear()
            Select Case r.Item("FChartDataBindType")
                Case 1 '以行为单位
                    ' A refresh that finds no rows leaves no current row to chart.
                    If Footer = -1 AndAlso Grid.Row < 0 Then Exit Sub
                    ' Parameters in the title are expanded first. Then each [Name] that matches a
                    ' grid column is replaced by that column's value in the current row, or
                    ' removed in footer mode. Brackets naming no column are left in the text.
                    If r.Item("FChartTitle") <> "" Then
                        mTempScreen = EasyWhere.ExplainParameterInDescString(r.Item("FChartTitle"), Form.Parameters, True) '标题可以含有参数，将参数提出
                        FlagNext = InStr(mTempScreen, "[")
                        While FlagNext > 0
                            k = InStr(FlagNext + 1, mTempScreen, "]")
                            If k > FlagNext Then
                                RowTitle = Mid(mTempScreen, FlagNext + 1, k - FlagNext - 1)
                                If Grid.Cols.IndexOf(RowTitle, False) >= 0 Then
                                    ' l counts the characters after "]" so the scan position can
                                    ' be recomputed once the replacement changes the length. For
                                    ' "A[x]B" with x = 10: l = 1, the text becomes "A10B",
                                    ' FlagNext = 4 - 1 - 1 = 2, and the next search starts at 4,
                                    ' on "B".
                                    l = Len(mTempScreen) - k
                                    If Footer = -1 Then
                                        mTempScreen = Left(mTempScreen, FlagNext - 1) & Grid.Item(Nothing, RowTitle) & Mid(mTempScreen, k + 1)
                                    Else
                                        mTempScreen = Left(mTempScreen, FlagNext - 1) & Mid(mTempScreen, k + 1)
                                    End If
                                    FlagNext = Len(mTempScreen) - l - 1
                                End If
                            End If
                            ' The scan restarts just after a replaced name, or two characters past
                            ' the last "[" otherwise. A bracket with no closing "]" is left as it is.
                            FlagNext = InStr(FlagNext + 2, mTempScreen, "[")
                        End While
                        Chart.Header.Text = mTempScreen
                        Chart.Header.Visible = True
                    End If
                    ' For chart type 1, each column gets its own series holding one Y value. The
                    ' label "caption[value]" is attached to series i-1, point 0.
                    If Chart.ChartGroups.Group0.ChartType = 1 Then
                        For i = 1 To GetSubStringN(cols, "|")
                            Series = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                            ' A Footer value other than -1, 0 or 1 leaves m_Val holding whatever
                            ' the previous column produced.
                            Select Case Footer
                                Case -1
                                    m_Val = Grid.Item(Nothing, GetSubString(cols, "|", i))
                                Case 0
                                    m_Val = Grid.Cols.Item(GetSubString(cols, "|", i)).Footer1Value
                                Case 1
                                    m_Val = Grid.Cols.Item(GetSubString(cols, "|", i)).Footer2Value
                            End Select

                            Series.Label = GetColCaption(Grid.Cols.Item(GetSubString(cols, "|", i)).Caption) & "[" & m_Val & "]"
                            ' Val turns a blank or non-numeric cell into 0, but the label above
                            ' still shows the raw text.
                            Series.Y.Add(Val(m_Val))


                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.East
                            lbl1.Text = GetColCaption(Grid.Cols.Item(GetSubString(cols, "|", i)).Caption) & "[" & m_Val & "]"
                            lbl1.Offset = 0
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = i - 1
                                .PointIndex = 0
                            End With

                        Next
                    Else
                        ' For other chart types there is a single series with one point per column
                        ' at x = 0, 1, 2 and so on. The x-axis value labels at the same numbers
                        ' carry the column captions, and each data label shows the value with
                        ' offset 2.
                        Chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
                        Chart.ChartArea.AxisX.ValueLabels.Clear()
                        Series = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                        Series.Label = ""
                        For i = 1 To GetSubStringN(cols, "|")
                            Select Case Footer
                                Case -1
                                    m_Val = Val(Grid.Item(Nothing, GetSubString(cols, "|", i)))
                                Case 0
                                    m_Val = Val(Grid.Cols.Item(GetSubString(cols, "|", i)).Footer1Value)
                                Case 1
                                    m_Val = Val(Grid.Cols.Item(GetSubString(cols, "|", i)).Footer2Value)
                            End Select
                            Series.PointData.Add(New PointF(i - 1, m_Val))
                            Dim AxisXVal As ValueLabel = Chart.ChartArea.AxisX.ValueLabels.AddNewLabel
                            AxisXVal.Text = GetColCaption(Grid.Cols.Item(GetSubString(cols, "|", i)).Caption)
                            AxisXVal.NumericValue = i - 1


                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.East
                            lbl1.Text = m_Val
                            lbl1.Offset = 2
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = 0
                                .PointIndex = i - 1
                            End With

                        Next
                    End If
                Case 2 '以列为单位
                    ' Layout 2 charts one column down all rows. When several columns are
                    ' configured, the grid's current column decides which one, compared by Name
                    ' and ignoring case. If the loop finds no match, i ends past the count and the
                    ' chart stays empty.
                    If GetSubStringN(cols, "|") > 1 Then

                        For i = 1 To GetSubStringN(cols, "|")
                            If UCase(Grid.Cols.Item(Grid.Col).Name) = UCase(GetSubString(cols, "|", i)) Then
                                Exit For
                            End If
                        Next
                        If i > GetSubStringN(cols, "|") Then
                            Exit Sub
                        End If
                        Mtitlecol = Grid.Col
                    ElseIf cols <> "" Then
                        ' A single entry is looked up by IndexOf. If cols is empty, mTitleCol
                        ' keeps its default of 0.
                        Mtitlecol = Grid.Cols.IndexOf(cols, True)
                    End If
                    ' Here "[]" becomes the caption of the charted column, and [Name] becomes the
                    ' caption of that column rather than a cell value.
                    If r.Item("FChartTitle") <> "" Then
                        mTempScreen = EasyWhere.ExplainParameterInDescString(r.Item("FChartTitle"), Form.Parameters, True) '标题可以含有参数，将参数提出
                        FlagNext = InStr(mTempScreen, "[")
                        While FlagNext > 0
                            k = InStr(FlagNext + 1, mTempScreen, "]")
                            If k > FlagNext Then
                                RowTitle = Mid(mTempScreen, FlagNext + 1, k - FlagNext - 1)
                                l = Len(mTempScreen) - k
                                If RowTitle = "" Then
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(Mtitlecol).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                ElseIf Grid.Cols.IndexOf(RowTitle, False) >= 0 Then
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(RowTitle).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                End If
                            End If
                            FlagNext = InStr(FlagNext + 2, mTempScreen, "[")
                        End While
                        Chart.Header.Text = mTempScreen
                        Chart.Header.Visible = True
                    End If
                    ' This clear repeats the one before the Select; nothing has been added to the
                    ' chart in between.
                    Chart.ChartGroups.Group0.ChartData.SeriesList.Clear()
                    Chart.ChartLabels.LabelsCollection.Clear()
                    ' For chart type 1, each grid row becomes a series with the charted column's
                    ' value as Y. When colsnametemp names a grid column, its cell labels the row
                    ' as "text[value]"; otherwise the value stands alone.
                    If Chart.ChartGroups.Group0.ChartType = 1 Then
                        For i = 0 To Grid.Rows.Count - 1
                            Series = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                            If Grid.Cols.IndexOf(colsnametemp, False) >= 0 Then
                                Series.Label = Grid.Item(i, colsnametemp) & "[" & Grid.Item(i, Mtitlecol) & "]"
                            Else
                                Series.Label = Grid.Item(i, Mtitlecol)
                            End If
                            Series.Y.Add(Val(Grid.Item(i, Mtitlecol)))

                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.East
                            If Grid.Cols.IndexOf(colsnametemp, False) >= 0 Then
                                lbl1.Text = Grid.Item(i, colsnametemp) & "[" & Grid.Item(i, Mtitlecol) & "]"
                            Else
                                lbl1.Text = Grid.Item(i, Mtitlecol)
                            End If
                            lbl1.Offset = 0
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = i
                                .PointIndex = 0
                            End With
                        Next
                    Else
                        ' For other chart types there is a single series plotted at x = row index.
                        ' The axis label comes from the colsnametemp cell when that column exists
                        ' and is blank otherwise, and the data label is "[value]" under the same
                        ' condition.
                        Chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
                        Chart.ChartArea.AxisX.ValueLabels.Clear()
                        Series = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                        Series.Label = ""
                        For i = 0 To Grid.Rows.Count - 1
                            Series.PointData.Add(New PointF(i, Val(Grid.Item(i, Mtitlecol))))
                            Dim AxisXVal As ValueLabel = Chart.ChartArea.AxisX.ValueLabels.AddNewLabel
                            If Grid.Cols.IndexOf(colsnametemp, False) >= 0 Then
                                AxisXVal.Text = Grid.Item(i, colsnametemp)
                            End If
                            AxisXVal.NumericValue = i

                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.East
                            If Grid.Cols.IndexOf(colsnametemp, False) >= 0 Then
                                lbl1.Text = "[" & Grid.Item(i, Mtitlecol) & "]"
                            End If
                            lbl1.Offset = 2
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = 0
                                .PointIndex = i
                            End With
                        Next
                    End If
                ' Layout 3 takes the first entry of cols as the category column that labels x, and
                ' turns each later entry into a series. For "Month|Sales|Cost", series 0 is Sales
                ' and series 1 is Cost, and row i is plotted at x = i.
                Case 3 '多列
                    '设置标题
                    If r.Item("FChartTitle") <> "" Then
                        mTempScreen = EasyWhere.ExplainParameterInDescString(r.Item("FChartTitle"), Form.Parameters, True) '标题可以含有参数，将参数提出
                        FlagNext = InStr(mTempScreen, "[")
                        While FlagNext > 0
                            k = InStr(FlagNext + 1, mTempScreen, "]")
                            If k > FlagNext Then
                                RowTitle = Mid(mTempScreen, FlagNext + 1, k - FlagNext - 1)
                                l = Len(mTempScreen) - k
                                If RowTitle = "" Then
                                    ' In layouts 3 and 4, "[]" becomes the caption of the grid's
                                    ' current column.
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(Grid.Col).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                ElseIf Grid.Cols.IndexOf(RowTitle, False) >= 0 Then
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(RowTitle).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                End If
                            End If
                            FlagNext = InStr(FlagNext + 2, mTempScreen, "[")
                        End While
                        Chart.Header.Text = mTempScreen
                        Chart.Header.Visible = True
                    End If
                    '创建序列
                    SearchStr = GetSubString(cols, "|", 1)
                    For c = 2 To GetSubStringN(cols, "|")
                        ColName = GetSubString(cols, "|", c)
                        ' The caption is taken from position c of FChartColsCaption, and a blank
                        ' entry falls back to the grid caption.
                        ColCaption = GetSubString(colsnametemp, "|", c)
                        Series1 = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                        If ColCaption = "" Then
                            Series1.Label = Grid.Cols.Item(ColName).Caption
                        Else
                            Series1.Label = ColCaption
                        End If
                    Next
                    '设置各个序列的值
                    If Chart.ChartGroups.Group0.ChartType = 1 Then
                        ' For chart type 1, each row gets a transparent, borderless
                        ' Coordinate-attached label showing its category text, and Form.recalc is
                        ' set. No coordinates are assigned here, and the final visibility pass
                        ' leaves these labels alone because they are not DataCoordinate.
                        For c = 0 To Grid.Rows.Count - 1
                            Dim mark1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            mark1.AttachMethod = AttachMethodEnum.Coordinate
                            mark1.Compass = LabelCompassEnum.East
                            mark1.Style.BackColor = Color.Transparent
                            mark1.Style.Border.BorderStyle = BorderStyleEnum.None
                            mark1.Text = Grid.Item(c, SearchStr)
                            mark1.Offset = 0
                        Next
                        Form.recalc = True
                    Else
                        ' For other chart types, the category text of row i becomes the x-axis
                        ' value label at i.
                        Chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
                        Chart.ChartArea.AxisX.ValueLabels.Clear()
                        For i = 0 To Grid.Rows.Count - 1
                            Dim AxisXVal As ValueLabel = Chart.ChartArea.AxisX.ValueLabels.AddNewLabel
                            AxisXVal.Text = Grid.Item(i, SearchStr)
                            AxisXVal.NumericValue = i
                        Next
                    End If

                    For i = 0 To Grid.Rows.Count - 1
                        For c = 2 To GetSubStringN(cols, "|")
                            SearchStr = GetSubString(cols, "|", c)
                            ' The series index is c - 2 because series were created in cols order
                            ' starting from the second entry.
                            Series1 = Chart.ChartGroups.Group0.ChartData.SeriesList.Item(c - 2)
                            Series1.PointData.Add(New PointF(i, Val(Grid.Item(i, SearchStr))))

                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.NorthEast
                            lbl1.Offset = 0
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = c - 2
                                .PointIndex = i
                            End With
                            ' The label shows the raw grid text, while the plotted Y is its Val.
                            lbl1.Text = Grid.Item(i, SearchStr)
                        Next
                    Next
                    Series1 = Nothing
                ' Layout 4 is the transpose of layout 3. Each grid row becomes a series named by
                ' its first-column cell, and each later entry gives one x position at c - 2. For
                ' "Month|Sales|Cost", Sales sits at x = 0 and Cost at x = 1, and series i holds
                ' row i.
                Case 4 '多行（与多列相反）
                    '设置标题
                    If r.Item("FChartTitle") <> "" Then
                        mTempScreen = EasyWhere.ExplainParameterInDescString(r.Item("FChartTitle"), Form.Parameters, True) '标题可以含有参数，将参数提出
                        FlagNext = InStr(mTempScreen, "[")
                        While FlagNext > 0
                            k = InStr(FlagNext + 1, mTempScreen, "]")
                            If k > FlagNext Then
                                RowTitle = Mid(mTempScreen, FlagNext + 1, k - FlagNext - 1)
                                l = Len(mTempScreen) - k
                                If RowTitle = "" Then
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(Grid.Col).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                ElseIf Grid.Cols.IndexOf(RowTitle, False) >= 0 Then
                                    mTempScreen = Left(mTempScreen, FlagNext - 1) & GetColCaption(Grid.Cols.Item(RowTitle).Caption) & Mid(mTempScreen, k + 1)
                                    FlagNext = Len(mTempScreen) - l - 1
                                End If
                            End If
                            FlagNext = InStr(FlagNext + 2, mTempScreen, "[")
                        End While
                        Chart.Header.Text = mTempScreen
                        Chart.Header.Visible = True
                    End If
                    'AxisX值
                    SearchStr = GetSubString(cols, "|", 1)
                    ' Series are created only if the first entry is a grid column.
                    If Grid.Cols.IndexOf(SearchStr, False) >= 0 Then
                        For c = 0 To Grid.Rows.Count - 1
                            Series1 = Chart.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                            Series1.Label = Grid.Item(c, SearchStr)
                        Next
                    End If
                    '将图例（创建序列）
                    If Chart.ChartGroups.Group0.ChartType = 1 Then
                        ' For chart type 1, each value column gets a transparent
                        ' Coordinate-attached label with its caption, and Form.recalc is set.
                        For c = 2 To GetSubStringN(cols, "|")
                            SearchStr = GetSubString(cols, "|", c)
                            ColCaption = GetSubString(colsnametemp, "|", c)


                            Dim mark1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            mark1.AttachMethod = AttachMethodEnum.Coordinate
                            mark1.Compass = LabelCompassEnum.East
                            mark1.Style.BackColor = Color.Transparent
                            mark1.Style.Border.BorderStyle = BorderStyleEnum.None
                            If ColCaption = "" Then
                                mark1.Text = Grid.Cols.Item(SearchStr).Caption
                            Else
                                mark1.Text = ColCaption
                            End If
                            mark1.Offset = 0
                        Next
                        Form.recalc = True
                    Else
                        ' For other chart types, the value columns' captions become the x-axis
                        ' value labels at 0, 1 and so on, matching the x positions used below.
                        Chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
                        Chart.ChartArea.AxisX.ValueLabels.Clear()
                        For c = 2 To GetSubStringN(cols, "|")
                            SearchStr = GetSubString(cols, "|", c)
                            ColCaption = GetSubString(colsnametemp, "|", c)

                            Dim AxisXVal As ValueLabel = Chart.ChartArea.AxisX.ValueLabels.AddNewLabel
                            If ColCaption = "" Then
                                AxisXVal.Text = Grid.Cols.Item(SearchStr).Caption
                            Else
                                AxisXVal.Text = ColCaption
                            End If
                            AxisXVal.NumericValue = c - 2
                        Next
                    End If


                    For c = 2 To GetSubStringN(cols, "|")
                        SearchStr = GetSubString(cols, "|", c)
                        For i = 0 To Grid.Rows.Count - 1
                            ' Series index i lines up with row i because the series were added in
                            ' row order above.
                            Series1 = Chart.ChartGroups.Group0.ChartData.SeriesList.Item(i)
                            Series1.PointData.Add(New PointF(c - 2, Val(Grid.Item(i, SearchStr))))

                            Dim lbl1 As Label = Chart.ChartLabels.LabelsCollection.AddNewLabel
                            lbl1.AttachMethod = AttachMethodEnum.DataCoordinate
                            lbl1.Compass = LabelCompassEnum.NorthEast
                            lbl1.Offset = 0
                            lbl1.Visible = True
                            With lbl1.AttachMethodData
                                .GroupIndex = 0
                                .SeriesIndex = i
                                .PointIndex = c - 2
                            End With
                            lbl1.Text = Grid.Item(i, SearchStr)
                        Next
                    Next
            End Select
        End If


        ' Field 5 equal to 1 shows every DataCoordinate label, and any other value hides them.
        ' Coordinate-attached labels are untouched, and with no saved setting all labels stay as
        ' they were created.
        If m_ChartPara <> "" Then
            Dim l1 As Boolean = IIf(Val(GetSubString(m_ChartPara, ",", 5)) = 1, True, False)

            For Each ChartLabel As Label In Chart.ChartLabels.LabelsCollection
                If ChartLabel.AttachMethod = AttachMethodEnum.DataCoordinate Then
                    ChartLabel.Visible = l1
                End If
            Next
        End If
    End Sub
End Module
