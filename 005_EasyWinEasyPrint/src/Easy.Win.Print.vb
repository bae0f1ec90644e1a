' Builds a C1PrintDocument page from the module-level PrintInfo settings: it sizes and fills the
' page header and footer, sets the content offsets from the margins, and opens the document or
' adds a page for batch runs. It then renders the body with GenerateFixedDoc or GenerateDoc and
' appends a printer-name and print-time line. ExplainStr expands the bracketed placeholders in
' header and footer text. Shared module state (OffsetLeft/OffsetTop, PageHeaderHeight,
' PageFooterHeight, CurrentX/CurrentY, LastBlockY) carries the layout into the body renderers, and
' GenerateDocument resets the position fields when it finishes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing

Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports Easy.Win.DB
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyWhere

Partial Module ModPrint

#Region "Generate Document"

    ''' <summary>
    ''' 生成文档
    ''' </summary>
    Public Sub GenerateDocument(ByVal PrintObjects() As StruObjInfo, Optional ByVal MarginLeft As Integer = 0, Optional ByVal MarginTop As Integer = 0, Optional ByVal MarginRight As Integer = 0, Optional ByVal MarginBottom As Integer = 0)
        '新建打印的参数类
        If IsNothing(PrintInfo) Then PrintInfo = New PrintInfo(NotSelectPrinters)

        '列的信息类
        If IsNothing(ColInfoList) Then ColInfoList = New InfoList
        If IsNothing(GridInfoList) Then GridInfoList = New InfoList

        Dim u As New C1.C1PrintDocument.Unit
        Dim RetHeader As Boolean   '是否有页眉
        Dim RetFooter As Boolean   '是否有页脚
        Dim RetStr As String
        Dim MeasureSize As C1.C1PrintDocument.MeasureInfo

        ' If reading the container's scroll position fails for any reason, both scroll values fall
        ' back to 0 instead of aborting the print.
        Try
            ScrollX = PrintContainer.AutoScrollPosition.x
            ScrollY = PrintContainer.AutoScrollPosition.y
        Catch ex As Exception
            ScrollX = 0
            ScrollY = 0
        End Try

        u.Type = 7  'mm

        With doc
            PageHeight = .PageSettings.PaperSize.Height
            .DefaultUnit = UnitTypeEnum.MM
            .BodyAreaSizeUnit.HeightUnit.Type = UnitTypeEnum.MM
            .BodyAreaSizeUnit.WidthUnit.Type = UnitTypeEnum.MM
            .BodyAreaSizeUnit.WidthUnit.Value = 0
            .BodyAreaSizeUnit.HeightUnit.Value = 0

            '取页眉的高度
            If PrintInfo.PageHeader.Text <> "" And PrintInfo.PageHeader.Visible = True And PrintInfo.CoverPrint = False Then
                ' The header height is the font size times 0.6 in millimetres, so a 10pt font
                ' gives "6MM". Text that measures taller enlarges it later.
                u.UnitValue = CStr(PrintInfo.PageHeader.Font.Size * 0.6) & "MM"
                .PageHeader.Height = u.Value()
                RetHeader = True
            ElseIf PrintInfo.PageHeaderFixed.Text <> "" And PrintInfo.CoverPrint = False Then
                u.UnitValue = CStr(PrintInfo.PageHeaderFixed.Font.Size * 0.6) & "MM"
                .PageHeader.Height = u.Value()
                RetHeader = True
            Else
                .PageHeader.Height = 0
            End If

            '取页脚的高度
            If PrintInfo.PageFooter.Text <> "" And PrintInfo.PageFooter.Visible = True Or PrintInfo.PageNumberShow Then
                u.UnitValue = CStr(PrintInfo.PageFooter.Font.Size * 0.6) & "MM"
                PageFooterHeight = CInt(u.Value)
                .PageFooter.Height = u.Value()
                RetFooter = True
            ElseIf PrintInfo.PageFooterFixed.Text <> "" Then
                u.UnitValue = CStr(PrintInfo.PageFooterFixed.Font.Size * 0.6) & "MM"
                PageFooterHeight = CInt(u.Value)
                .PageFooter.Height = u.Value()
                RetFooter = True
            Else
                .PageFooter.Height = 0
            End If
            u = Nothing

            ' Margins passed in are remembered in FirstMarginTop/FirstMarginLeft. A later call
            ' with all four margins at 0 reuses them, so every piece of a batch gets the same
            ' offsets.
            If MarginLeft <> 0 Or MarginTop <> 0 Or MarginRight <> 0 Or MarginBottom <> 0 Then
                OffsetLeft = -MarginLeft
                OffsetTop = -MarginTop
                OffsetTop = OffsetTop
                FirstMarginTop = MarginTop
                FirstMarginLeft = MarginLeft
            Else
                OffsetTop = -FirstMarginTop
                OffsetLeft = -FirstMarginLeft
            End If

            ' A plain print, or the first piece of a batch (counter 0), opens a new document.
            ' Later batch pieces only append a page, unless BatchPrintFirstPCS is set, in which
            ' case neither happens.
            If BatchPrint = False OrElse BatchPCS_g = 0 Then
                .StartDoc()
            ElseIf BatchPrintFirstPCS = False Then
                .NewPageConfigure()
                .NewPage()
            End If

            If RetHeader And PrintInfo.CoverPrint = False Then
                Dim style1 As New C1DocStyle(doc)

                With style1
                    .Font = PrintInfo.PageHeader.Font
                    .TextAlignVert = AlignVertEnum.Far
                    If PrintInfo.PageHeader.Text <> "" And PrintInfo.PageHeader.Visible = True Then
                        .TextAlignHorz = PrintInfo.PageHeader.Align
                        .Font = PrintInfo.PageHeader.Font
                        ' A visible header shows the fixed header text followed by the header
                        ' text. Otherwise the fixed text appears alone. The colour always comes
                        ' from PageHeader.
                        RetStr = PrintInfo.PageHeaderFixed.Text & PrintInfo.PageHeader.Text
                    Else
                        .TextAlignHorz = PrintInfo.PageHeaderFixed.Align
                        .Font = PrintInfo.PageHeaderFixed.Font
                        RetStr = PrintInfo.PageHeaderFixed.Text
                    End If

                    .TextColor = PrintInfo.PageHeader.Color
                End With

                .PageHeader.RenderText.Style = style1
                RetStr = ExplainStr(RetStr)
                .PageHeader.RenderText.Text = RetStr
                .PageHeader.Style.Borders.Bottom = New LineDef(Color.Silver, 1)
                MeasureSize = .MeasureDirectText(RetStr, .PageHeader.Width, 0, style1)

                ' The measured height is taken at the header's width. If it wraps taller than the
                ' font-based estimate, the header grows to fit, plus 1.
                If MeasureSize.Height > .PageHeader.Height Then .PageHeader.Height = MeasureSize.Height + 1

                style1.Dispose()
                style1 = Nothing
            Else
                .PageHeader.Style.Borders.AllEmpty = True
                .PageHeader.AutoWidth = False
                .PageHeader.Style.AlignInParentHorz = AlignInParentHorzEnum.Stretch
            End If

            PageHeaderHeight = CInt(.PageHeader.Height)
            ' The offsets start as negative margins. Shifting them down by the final header height
            ' keeps body content below the header.
            OffsetTop += PageHeaderHeight

            Dim style2 As New C1DocStyle(doc)

            style2.TextAlignHorz = AlignHorzEnum.Center
            RetStr = ""
            If PrintInfo.PageNumberShow = True Then
                RetStr = PrintInfo.PageNumberFormat
                ' The default page-number format is used when PageNumberFormat is empty. Its
                ' placeholders are expanded by ExplainStr below.
                If RetStr = "" Then RetStr = "第[页号]页 共 [页数]页"

            End If

            If RetFooter = True Then
                ' The footer is the fixed text, the footer text, four spaces and then the
                ' page-number string. The Trim below removes the padding when some parts are
                ' empty.
                RetStr = PrintInfo.PageFooterFixed.Text & PrintInfo.PageFooter.Text & "    " & RetStr

                If PrintInfo.PageFooter.Text <> "" And PrintInfo.PageFooter.Visible = True Then
                    style2.TextAlignHorz = PrintInfo.PageFooter.Align
                    style2.Font = PrintInfo.PageFooter.Font
                Else
                    style2.TextAlignHorz = PrintInfo.PageFooterFixed.Align
                    ' The fixed footer font is applied only when it is set, otherwise the style's
                    ' default font stays.
                    If Not PrintInfo.PageFooterFixed.Font Is Nothing Then
                        style2.Font = PrintInfo.PageFooterFixed.Font
                    End If
                End If
                style2.TextColor = PrintInfo.PageFooter.Color
            End If

            style2.TextAlignVert = AlignVertEnum.Default
            RetStr = RetStr.Trim
            RetStr = ExplainStr(RetStr)
            If RetStr <> "" Then
                .PageFooter.RenderText.Style = style2
                .PageFooter.Style.Borders.Top = New LineDef(Color.Silver, 1)
                .PageFooter.RenderText.Text = RetStr
                MeasureSize = .MeasureDirectText(RetStr, .PageFooter.Width, 0, style2)

                ' As with the header, the footer grows to fit its wrapped text, plus 1.
                ' PageFooterHeight is then updated to the final value.
                If MeasureSize.Height > .PageFooter.Height Then .PageFooter.Height = MeasureSize.Height + 1
            Else
                .PageFooter.Style.Borders.AllEmpty = True
            End If
            PageFooterHeight = CInt(.PageFooter.Height)
            style2.Dispose()
            style2 = Nothing

            ' FixedPrint selects layout-based rendering. Otherwise GenerateDoc renders the content
            ' as flowing output.
            If PrintInfo.FixedPrint Then
                '按文档形势打印
                GenerateFixedDoc()
            Else
                '按流动打印
                GenerateDoc(False)
            End If

            MeasureSize = Nothing
            RetStr = ""
            ' GetLanguageText returns localised text for the key, with the given Chinese text as
            ' its fallback.
            If UserName <> "" And PrintInfo.ExporterShow = True Then RetStr = EasyUser.GetLanguageText("Print.frmPrint.StrFolder.String1", "打印人：") & UserName

            If PrintInfo.ExportDateShow Then
                Dim timeString As String
                Try
                    ' A format that Format rejects makes the time fall back to the short date
                    ' string.
                    timeString = Format(Now, PrintInfo.ExportDateFormat)
                Catch ex As Exception
                    timeString = Now.Date.ToShortDateString
                End Try

                RetStr = RetStr & "    " & EasyUser.GetLanguageText("Print.frmPrint.StrFolder.String2", "打印时间：") & timeString
            End If
            RetStr = RetStr.Trim

            '前后加页脚
            If RetStr <> "" Then
                Dim style3 As New C1DocStyle(doc)
                Dim fontConverter As System.Drawing.FontConverter

                With style3
                    .TextColor = Color.Black
                    fontConverter = New System.Drawing.FontConverter()
                    .Font = CType(fontConverter.ConvertFrom("宋体, 9pt"), Font)
                    fontConverter = Nothing
                    .LineSpacing = 50
                End With
                ' If body content has already run past the body area, the signature line starts on
                ' a fresh page.
                If (.BodyAreaSize.Height - CurrentY) < 0 Then
                    .NewPageConfigure()
                    .NewPage()
                End If
                ' An empty block fills the remaining flow height minus 15 mm. This pushes the
                ' printer and time line toward the bottom of the current page.
                .RenderBlockText("", .PrintableAreaSize.Width, .AvailableBlockFlowHeight - 15)
                style3.TextAlignHorz = AlignHorzEnum.Near

                MeasureSize = .RenderBlockText(RetStr, style3)
                style3.Dispose()
                style3 = Nothing
            End If

            ' In batch mode the document stays open so further pieces can be appended. The caller
            ' must end it.
            If BatchPrint = False Then
                .EndDoc()
            End If
        End With

        ' Position state is reset so the next document starts at the top-left.
        LastBlockY = 0
        CurrentX = 0
        CurrentY = 0
    End Sub

    Private Function ExplainStr(ByVal srcStr As String) As String
        If Not Parameters Is Nothing Then
            srcStr = EasyWhere.ExplainParameterInDescString(srcStr, Parameters, True)
        End If

        Dim RetStr As String
        RetStr = Replace(srcStr, "[页号]", "[@@PageNo@@]")
        RetStr = Replace(RetStr, "[页数]", "[@@PageCount@@]")
        RetStr = Replace(RetStr, "[单位全称]", EasyUser.ClientName)
        RetStr = Replace(RetStr, "[单位简称]", EasyUser.ClientShortName)
        RetStr = Replace(RetStr, "[打印人]", UserName)
        RetStr = Replace(RetStr, "[日期]", Format(Now.Date, "yyyy-MM-dd"))
        RetStr = Replace(RetStr, "[日期时间]", Format(Now, "yyyy-MM-dd HH:mm:ss"))
        RetStr = Replace(RetStr, "[长日期]", Format(Now, "yyyy年MM月dd日"))

        Return RetStr
    End Function

    ''' <summary>
    ''' Reports whether any of the placeholders handled by ExplainStr occur in the text. When none
    ''' is found, the function falls through and returns False by default.
    ''' </summary>
    Private Function ExistsMicro(ByVal srcStr As String) As Boolean
        If InStr(srcStr, "[页号]") > 0 Or InStr(srcStr, "[页数]") > 0 Or InStr(srcStr, "[单位全称]") > 0 Or InStr(srcStr, "[单位简称]") > 0 _
            Or InStr(srcStr, "[打印人]") > 0 Or InStr(srcStr, "[日期]") > 0 Or InStr(srcStr, "[日期时间]") > 0 Or InStr(srcStr, "[长日期]") > 0 Then
            Return True
        End If
    End Function

#End Region

End Module
