' Adds grouped subtotal rows to an EasyGrid's FlexGrid, one group level per named field, with each
' column's total type taken from its Footer1 setting.
Partial Module ModFunctionLibs

    ''' <summary>
    ''' 更新小计
    ''' </summary>
    Public Sub UpdateSubtotal(ByVal Grid As EasyGrid, ByVal SubtotalFields As String, ByVal SubtotalTexts As String)
        Dim iCol, iCol1, i As Integer

        ' The grid's own footer is switched off, so totals appear only as subtotal rows placed
        ' below each group.
        Grid.ShowFooter = False
        With Grid.FlexGrid
            .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
            ' The position i in the comma list is the group level; for example "Dept,Month" gives
            ' Dept level 1 and Month level 2.
            For i = 1 To EasyFC.GetSubStringN(SubtotalFields, ",")
                ' Names not found give a negative index and are skipped, while i still advances.
                iCol = Grid.Cols.IndexOf(EasyFC.GetSubString(SubtotalFields, ",", i), False)
                If iCol >= 0 Then
                    ' EasyGrid column indexes are shifted by one when passed to the FlexGrid.
                    .Tree.Column = iCol + 1
                    For iCol1 = 0 To Grid.Cols.Count - 1
                        ' Footer1 is lowercased, so "SUM" also matches; other values add no totals
                        ' for that column.
                        Select Case LCase(Grid.Cols(iCol1).Footer1)
                            Case "sum"
                                '小计
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol1 + 1, EasyUser.GetLanguageText("Report.frmReport.StringFolder.String1", "合计"))
                                ' Uses the i-th SubtotalTexts entry as the caption, or "{0}" plus
                                ' the localized subtotal word when that entry is empty.
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, i, iCol + 1, iCol1 + 1, IIf(EasyFC.GetSubString(SubtotalTexts, ",", i) = "", "{0}" & EasyUser.GetLanguageText("Report.frmReport.StringFolder.String2", "小计"), EasyFC.GetSubString(SubtotalTexts, ",", i)))
                            Case "avg"
                                '平均
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Average, 0, -1, iCol1 + 1, EasyUser.GetLanguageText("Report.frmReport.StringFolder.String1", "合计"))
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Average, i, iCol + 1, iCol1 + 1, IIf(EasyFC.GetSubString(SubtotalTexts, ",", i) = "", "{0}" & EasyUser.GetLanguageText("Report.frmReport.StringFolder.String2", "小计"), EasyFC.GetSubString(SubtotalTexts, ",", i)))
                            Case "count"
                                '计数
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 0, -1, iCol1 + 1, EasyUser.GetLanguageText("Report.frmReport.StringFolder.String1", "合计"))
                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, i, iCol + 1, iCol1 + 1, IIf(EasyFC.GetSubString(SubtotalTexts, ",", i) = "", "{0}" & EasyUser.GetLanguageText("Report.frmReport.StringFolder.String2", "小计"), EasyFC.GetSubString(SubtotalTexts, ",", i)))
                        End Select
                    Next
                End If
            Next
        End With
    End Sub

End Module
