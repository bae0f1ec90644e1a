' Presents and edits the print setup: printer, paper, orientation, margins, the text items such as
' page header, footer and titles, per-grid layout options, and global print flags. On load, the
' form copies PrintSettings, PageSettings, PrintInfo and GridInfoList into its combos, text boxes
' and two grids. It also builds tmpColList from the ColInfoList entries whose Value is 1. The
' grids act as working copies: FillGrdItemData and GetGrdItemData move one grdItem row to and from
' the editor controls. Only SaveSet, run by OK, writes rows and controls back into the shared
' objects and swaps tmpColList into ModPrint.ColInfoList. InitProcess is held True while rows are
' added, so the row-change handler ignores half-built rows.
Imports Easy.Win.EasyGrid.Const
Imports System.Drawing.Printing
Imports C1.C1PrintDocument
Imports Easy.WinUser
Imports Microsoft.Win32
Imports Easy.Win.EasyWhere
Imports Easy.Win.Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.MiriBex
Imports Easy.Win

Partial Friend Class frmPageSetting
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True only while InitItem fills the grids; grdItem_AfterRowColChange checks it so that row
    ''' changes raised by adding rows do not push incomplete rows into the editor controls.
    ''' </summary>
    Private InitProcess As Boolean
    ''' <summary>
    ''' Working copy of the column list, built on load from the ColInfoList entries with Value 1;
    ''' SaveSet replaces ModPrint.ColInfoList with it and then clears this field.
    ''' </summary>
    Private tmpColList As InfoList
    '可打印对象ID
    Private GridID As String
    ''' <summary>
    ''' Set True while the load handler does its work and cleared at its end; InitItem also clears
    ''' it just before filling the grid-list editors.
    ''' </summary>
    Private isLoad As Boolean

    '打印设置
    Friend PrintSettings As PrinterSettings
    ''' <summary>
    ''' Printer and page objects supplied from outside; the load handler reads them into the
    ''' controls and SaveSet writes the choices back into the same objects, so both must be set
    ''' before the form loads.
    ''' </summary>
    Friend PageSettings As PageSettings

    Friend WithEvents txtmarginsBottom As System.Windows.Forms.TextBox
    Friend WithEvents txtmarginsTop As System.Windows.Forms.TextBox
    Friend WithEvents txtmarginsRight As System.Windows.Forms.TextBox
    Friend WithEvents txtmarginsLeft As System.Windows.Forms.TextBox
    ''' <summary>
    ''' RadioButton2 stands for landscape and RadioButton1 for portrait, both when loading
    ''' PageSettings.Landscape and when saving it.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbPaperSrc As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPapers As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPrinter As System.Windows.Forms.ComboBox

    '系统输出设置

    Private Sub frmPageSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The skin is applied first so that the later copy of the form's back colour into TextBox1
        ' picks up the skinned colour.
        EasyUser.SetSkin(Me)

        Dim i As Integer
        ' Lists every installed printer by name, in system order, so the combo text can be matched
        ' against the saved printer name below.
        For i = 0 To PrinterSettings.InstalledPrinters.Count - 1
            cmbPrinter.Items.Add(PrinterSettings.InstalledPrinters(i))
        Next i
        ' Setting the text selects the matching printer; if that assignment throws, the first
        ' listed printer is selected instead.
        Try
            cmbPrinter.Text = PrintSettings.PrinterName
        Catch ex As Exception
            cmbPrinter.SelectedIndex = 0
        End Try

        If PageSettings.Landscape Then
            Me.RadioButton2.Checked = True
        Else
            Me.RadioButton1.Checked = True
        End If

        ' Margins are held in hundredths of an inch and shown in millimetres: 1 mm is 100/25.4 =
        ' 3.937 hundredths, so a margin of 100 (one inch) shows as 25.4, rounded to two decimals.
        ' SaveSet multiplies by the same factor to go back.
        txtmarginsLeft.Text = System.Math.Round(PageSettings.Margins.Left / 3.937007874015748, 2)
        txtmarginsRight.Text = System.Math.Round(PageSettings.Margins.Right / 3.937007874015748, 2)
        txtmarginsTop.Text = System.Math.Round(PageSettings.Margins.Top / 3.937007874015748, 2)
        txtmarginsBottom.Text = System.Math.Round(PageSettings.Margins.Bottom / 3.937007874015748, 2)

        ' TextBox1 takes the form's background colour so it blends into the form.
        TextBox1.BackColor = Me.BackColor

        ' Captions are only translated when the user is not on the default language, using the
        ' resource key shared with the option-set form.
        If EasyUser.IsDefaultLanguage = False Then
            EasyUser.SetFormLanguage("Print.frmOptionSet", Me)
        End If

        isLoad = True

        '显示系统可输出对象

        If Not IsNothing(ColInfoList) Then
            ' Only entries with Value 1 are copied, so others are dropped from the list SaveSet
            ' installs. Each copy is a new InfoItem with the same item name and a new GridColInfo
            ' filled field by field, so edits to the copies leave the GridColInfo objects still
            ' held by ColInfoList untouched until OK is pressed.
            Dim sti As InfoItem
            For Each sti In ColInfoList.Values
                If sti.Value = 1 Then
                    Dim sti2 As InfoItem = New InfoItem(sti.Item, "", "", Nothing)
                    Dim stc As GridColInfo = New GridColInfo
                    Dim stc2 As GridColInfo = CType(sti.tag, GridColInfo)
                    With stc
                        .ColAlign = stc2.ColAlign
                        .ColBackColor = stc2.ColBackColor
                        .ColCaption = stc2.ColCaption
                        .ColFixedAlign = stc2.ColFixedAlign
                        .ColFont = stc2.ColFont
                        .ColForeColor = stc2.ColForeColor
                        .ColFormat = stc2.ColFormat
                        .ColTag = stc2.ColTag
                        .ColVisible = stc2.ColVisible
                        .ColWidth = stc2.ColWidth
                        .GridID = stc2.GridID
                        .Index = stc2.Index
                        .Vaild = stc2.Vaild
                    End With
                    sti2.tag = stc
                    tmpColList.Add(sti2)
                End If
            Next
        End If

        ' Fills the item grid, the grid list and the print option controls from PrintInfo and
        ' GridInfoList, then shows the first row of each.
        InitItem()

        isLoad = False

    End Sub

    Private Sub InitItem()

        ' One FontConverter and one ColorConverter turn fonts and colours into strings for the
        ' grid cells; SaveSet and FillGrdItemData parse the same strings back, so whatever is
        ' stored in these cells must stay readable by these converters.
        Dim converter As FontConverter = New FontConverter()
        Dim converterColor As ColorConverter = New ColorConverter()
        ' Raised before any row is added so that row-change events caused by Rows.Add are ignored
        ' until the grid is complete.
        InitProcess = True
        '设置打印
        Dim objrow As EasyGrid.RowCollection.Row
        ' The template type decides which text items can be edited. Bill and the three format
        ' types get only page header and footer. Report, basic and other types add the title,
        ' three subtitles and three attach notes. XML types get no rows and have the text and
        ' print option controls disabled.
        Select Case PrintTypeID
            Case PrintTemplateTypeEnum.Bill, PrintTemplateTypeEnum.BillFormat, _
                 PrintTemplateTypeEnum.ReportFormat, PrintTemplateTypeEnum.BasicFormat
                objrow = Me.grdItem.Rows.Add
                ' FItemKey holds the fixed key SaveSet uses to map a row back to its PrintInfo
                ' member; FItem holds the caption shown to the user and reused in the group box
                ' title.
                objrow("FItemKey", True) = "PageHeader"
                objrow("FItem", True) = "页眉"
                With PrintInfo.PageHeader
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "PageFooter"
                objrow("FItem", True) = "页脚"
                With PrintInfo.PageFooter
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
            Case PrintTemplateTypeEnum.Report, PrintTemplateTypeEnum.Basic, PrintTemplateTypeEnum.Other
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "PageHeader"
                objrow("FItem", True) = "页眉"
                With PrintInfo.PageHeader
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "PageFooter"
                objrow("FItem", True) = "页脚"
                With PrintInfo.PageFooter
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "Title"
                objrow("FItem", True) = "主标题"
                With PrintInfo.Title
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "SubTitle1"
                objrow("FItem", True) = "副标题1"
                With PrintInfo.SubTitle1
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "SubTitle2"
                objrow("FItem", True) = "副标题2"
                With PrintInfo.SubTitle2
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "SubTitle3"
                objrow("FItem", True) = "副标题3"
                With PrintInfo.SubTitle3
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "AttachNote1"
                objrow("FItem", True) = "尾标题1"
                With PrintInfo.AttachNote1
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "AttachNote2"
                objrow("FItem", True) = "尾标题2"
                With PrintInfo.AttachNote2
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
                objrow = Me.grdItem.Rows.Add
                objrow("FItemKey", True) = "AttachNote3"
                objrow("FItem", True) = "尾标题3"
                With PrintInfo.AttachNote3
                    objrow("FText", True) = .Text
                    objrow("FFont", True) = converter.ConvertToString(.Font)
                    objrow("FColor", True) = converterColor.ConvertToString(.Color)
                    objrow("FAlign", True) = .Align
                    objrow("FFixed", True) = .Fixed
                    objrow("FVisible", True) = .Visible
                End With
            Case PrintTemplateTypeEnum.XML, PrintTemplateTypeEnum.XMLFormat
                ' XML types add no item rows, so FillGrdItemData is never called for them; the
                ' editors are disabled instead of being filled.
                Me.ckCoverPrint.Enabled = False
                Me.ckColorPrint.Enabled = False
                Me.ckExporterShow.Enabled = False
                Me.ckPageNumberShow.Enabled = False
                Me.txtPageNumberFormat.Enabled = False
                Me.ckExportDateShow.Enabled = False
                Me.cmbExportDateFormat.Enabled = False
                Me.ckOrderColPrint.Enabled = False
                Me.btnDefault.Enabled = False
                Me.txtText.Enabled = False
                Me.btnTextFont.Enabled = False
                Me.btnTextColor.Enabled = False
                Me.ckTextVisible.Enabled = False
                Me.ckTextFixed.Enabled = False
                Me.cmbTextAlign.Enabled = False
                Me.txtBodySpace.Enabled = False
                Me.txtHeaderSpace.Enabled = False
        End Select

        '网格设置
        Dim unit As New C1.C1PrintDocument.Unit
        ' Only grids whose entry has Value 1 get a row; FName stores the entry's item name, which
        ' SaveSet later uses to look the entry up again in GridInfoList.
        If Not IsNothing(GridInfoList) Then
            Dim obj As Object
            For Each obj In GridInfoList.Values
                If obj.Value = 1 Then
                    Dim stc As GridInfo = obj.tag
                    With stc
                        objrow = Me.grdList.Rows.Add()
                        objrow("FName", True) = obj.item
                        objrow("FCkHeaderFont", True) = .SpecifyHeaderFont
                        objrow("FHeaderFont", True) = converter.ConvertToString(.HeaderFont)
                        ' Row heights and the separator height are kept in pixels but edited in
                        ' twips (1/1440 inch), converted with the C1 Unit helper and rounded to
                        ' whole twips by CInt. SaveSet converts them back to pixels, so a round
                        ' trip can shift a value slightly.
                        objrow("FHeaderRowHeight", True) = CInt(unit.ConvertUnit(.HeaderRowHeight, C1.C1PrintDocument.UnitTypeEnum.Pixel, C1.C1PrintDocument.UnitTypeEnum.Twip))
                        objrow("FCkBodyFont", True) = .SpecifyBodyFont
                        objrow("FBodyFont", True) = converter.ConvertToString(.BodyFont)
                        objrow("FBodyRowHeight", True) = CInt(unit.ConvertUnit(.BodyRowHeight, C1.C1PrintDocument.UnitTypeEnum.Pixel, C1.C1PrintDocument.UnitTypeEnum.Twip))
                        objrow("FCkBodyLines", True) = .SpecifyBodyLines
                        objrow("FBodyLines", True) = .BodyLines
                        objrow("FBodyWrap", True) = .BodyWrap
                        objrow("FPageSummary", True) = .PageSummary
                        objrow("FRepeatHeaderDoc", True) = .RepeatHeaderDoc
                        objrow("FRepeatFooterDoc", True) = .RepeatFooterDoc
                        objrow("FFullWidth", True) = .FullWidth
                        objrow("FSeperateHeight", True) = CInt(unit.ConvertUnit(.SeperateHeight, C1.C1PrintDocument.UnitTypeEnum.Pixel, C1.C1PrintDocument.UnitTypeEnum.Twip))
                        objrow("FSeperateLine", True) = .SeperateLine
                        objrow("FGridLineWidth", True) = .GridLineWidth
                    End With
                End If
            Next
            unit = Nothing
        End If

        '批印设置
        With PrintInfo
            ' Global print flags are copied straight from PrintInfo; header and body spacing are
            ' shown as text and written back as text by SaveSet.
            Me.ckCoverPrint.Checked = .CoverPrint
            Me.ckColorPrint.Checked = .ColorPrint
            Me.ckExporterShow.Checked = .ExporterShow
            Me.ckPageNumberShow.Checked = .PageNumberShow
            Me.txtPageNumberFormat.Text = .PageNumberFormat
            Me.ckExportDateShow.Checked = .ExportDateShow
            ' SelectedValue picks the format entry whose value matches; if none matches, no entry
            ' is selected.
            Me.cmbExportDateFormat.SelectedValue = .ExportDateFormat
            Me.ckOrderColPrint.Checked = .OrderColPrint
            Me.ckFixedPrint.Checked = .FixedPrint
            Me.ckRedirect.Checked = .Redirect
            Me.txtHeaderSpace.Text = .HeaderSpace
            Me.txtBodySpace.Text = .BodySpace
        End With
        ' InitProcess is cleared only after scrolling. The first item row is then loaded
        ' explicitly, because the row changes during filling were ignored.
        Me.grdItem.ScrollToRow(0)
        InitProcess = False

        If Me.grdItem.Rows.Count > 0 Then
            FillGrdItemData(0)
        End If
        If Me.grdList.Rows.Count > 0 Then
            ' Grid editors are enabled only when at least one grid row exists; row 0 is then
            ' selected and its data loaded.
            SetGridItemEnable(True)
            Me.grdList.Row = 0
            isLoad = False
            FillGrdListData(0)
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the grid list and its editors together. The five page-flow options
    ''' follow the saved PrintInfo.FixedPrint, not the Enable argument or the ckFixedPrint box, so
    ''' they stay off while fixed printing is on even when Enable is True.
    ''' </summary>
    Private Sub SetGridItemEnable(ByVal Enable As Boolean)

        Me.grdList.Enabled = Enable
        Me.GBItem.Enabled = Enable
        Me.grdSimulation.Enabled = Enable
        Me.PropGrid.Enabled = Enable
        Me.ckGrdRepeatHeaderDoc.Enabled = Not PrintInfo.FixedPrint
        Me.ckGrdBodyLines.Enabled = Not PrintInfo.FixedPrint
        Me.txtGrdBodyLines.Enabled = Not PrintInfo.FixedPrint
        Me.ckGrdRepeatFooterDoc.Enabled = Not PrintInfo.FixedPrint
        Me.ckPageSummary.Enabled = Not PrintInfo.FixedPrint

    End Sub

    ''' <summary>
    ''' Saves first and only then sets DialogResult, so a caller that sees OK gets PrintSettings,
    ''' PageSettings, PrintInfo and the lists already updated.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        SaveSet()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SaveSet()
        ' The printer name is set first, so that PaperSources and PaperSizes below are read from
        ' the newly chosen printer.
        PrintSettings.PrinterName = Me.cmbPrinter.Text
        ' Paper source and size are matched by list position. Both combos must be filled in the
        ' same order as the chosen printer's collections, and both need a selection, because an
        ' index of -1 has no entry.
        ' A printer that reports no paper source (a PDF printer) leaves the list empty.
        If Me.cmbPaperSrc.SelectedIndex >= 0 Then PageSettings.PaperSource = PrintSettings.PaperSources(Me.cmbPaperSrc.SelectedIndex)
        PageSettings.PaperSize = PrintSettings.PaperSizes(Me.cmbPapers.SelectedIndex)
        If Me.RadioButton2.Checked Then
            PageSettings.Landscape = True
        Else
            PageSettings.Landscape = False
        End If

        ' Val reads the leading number and gives 0 for text that does not start with one, so a
        ' blank box yields a zero margin. For example, 25.4 mm becomes 25.4 * 3.937 = 100
        ' hundredths of an inch, converted to a whole number when stored.
        PageSettings.Margins.Left = Val(txtmarginsLeft.Text) * 3.937007874015748
        PageSettings.Margins.Right = Val(txtmarginsRight.Text) * 3.937007874015748
        PageSettings.Margins.Top = Val(txtmarginsTop.Text) * 3.937007874015748
        PageSettings.Margins.Bottom = Val(txtmarginsBottom.Text) * 3.937007874015748

        Dim converter As FontConverter = New FontConverter()
        Dim converterColor As ColorConverter = New ColorConverter()
        With PrintInfo
            '重印
            .CoverPrint = Me.ckCoverPrint.Checked
            .ColorPrint = Me.ckColorPrint.Checked
            .ExporterShow = Me.ckExporterShow.Checked
            .PageNumberShow = Me.ckPageNumberShow.Checked
            .PageNumberFormat = Me.txtPageNumberFormat.Text
            .ExportDateShow = Me.ckExportDateShow.Checked
            ' Takes the combo's SelectedValue, which is Nothing when no entry is selected.
            .ExportDateFormat = Me.cmbExportDateFormat.SelectedValue
            .OrderColPrint = Me.ckOrderColPrint.Checked
            .FixedPrint = Me.ckFixedPrint.Checked
            .Redirect = Me.ckRedirect.Checked
            .HeaderSpace = Me.txtHeaderSpace.Text
            .BodySpace = Me.txtBodySpace.Text
        End With

        '保存格式

        Dim i As Integer
        Dim objrow As EasyGrid.RowCollection.Row
        Dim obj As Object
        Dim po As PageItem
        '保存页眉
        For i = 0 To Me.grdItem.Rows.Count - 1
            objrow = Me.grdItem.Rows(i)
            ' Each row's FItemKey selects the PrintInfo member to overwrite; the keys are the ones
            ' InitItem wrote.
            obj = objrow("FItemKey", True)
            If obj = "PageHeader" Then
                po = PrintInfo.PageHeader
            ElseIf obj = "PageFooter" Then
                po = PrintInfo.PageFooter
            ElseIf obj = "Title" Then
                po = PrintInfo.Title
            ElseIf obj = "SubTitle1" Then
                po = PrintInfo.SubTitle1
            ElseIf obj = "SubTitle2" Then
                po = PrintInfo.SubTitle2
            ElseIf obj = "SubTitle3" Then
                po = PrintInfo.SubTitle3
            ElseIf obj = "AttachNote1" Then
                po = PrintInfo.AttachNote1
            ElseIf obj = "AttachNote2" Then
                po = PrintInfo.AttachNote2
            ElseIf obj = "AttachNote3" Then
                po = PrintInfo.AttachNote3
            End If
            ' A row whose key matches none of the names leaves po as Nothing and is skipped.
            If Not po Is Nothing Then
                With po
                    .Text = objrow("FText", True)
                    ' Font and colour strings are parsed with the same converter types that
                    ' produced them in InitItem or GetGrdItemData.
                    .Font = converter.ConvertFromString(objrow("FFont", True))
                    .Color = converterColor.ConvertFromString(objrow("FColor", True))
                    .Align = objrow("FAlign", True)
                    .Fixed = objrow("FFixed", True)
                    .Visible = objrow("FVisible", True)
                End With
            End If
            ' po is reset on every pass so that an unknown key cannot reuse the previous row's
            ' target.
            po = Nothing
        Next
        Dim unit As New C1.C1PrintDocument.Unit
        '保存网格
        Dim stg As GridInfo
        For i = 0 To Me.grdList.Rows.Count - 1
            objrow = Me.grdList.Rows(i)
            ' The grid entry is found again by the name saved in FName, and the row's values are
            ' written into that entry's existing GridInfo object rather than into a new one.
            stg = ModPrint.GridInfoList.Item(objrow("FName", True)).tag
            If Not stg Is Nothing Then
                With stg
                    .SpecifyHeaderFont = objrow("FCkHeaderFont", True)
                    .HeaderFont = converter.ConvertFromString(objrow("FHeaderFont", True))
                    ' Heights edited in twips are converted back to the pixels GridInfo holds, the
                    ' reverse of the conversion in InitItem.
                    .HeaderRowHeight = unit.ConvertUnit(objrow("FHeaderRowHeight", True), C1.C1PrintDocument.UnitTypeEnum.Twip, C1.C1PrintDocument.UnitTypeEnum.Pixel)
                    .SpecifyBodyFont = objrow("FCkBodyFont", True)
                    .BodyFont = converter.ConvertFromString(objrow("FBodyFont", True))
                    .BodyRowHeight = unit.ConvertUnit(objrow("FBodyRowHeight", True), C1.C1PrintDocument.UnitTypeEnum.Twip, C1.C1PrintDocument.UnitTypeEnum.Pixel)
                    .SpecifyBodyLines = objrow("FCkBodyLines", True)
                    .BodyLines = objrow("FBodyLines", True)
                    .BodyWrap = objrow("FBodyWrap", True)
                    .FullWidth = objrow("FFullWidth", True)
                    .SeperateLine = objrow("FSeperateLine", True)
                    .SeperateHeight = unit.ConvertUnit(objrow("FSeperateHeight", True), C1.C1PrintDocument.UnitTypeEnum.Twip, C1.C1PrintDocument.UnitTypeEnum.Pixel)
                    .PageSummary = objrow("FPageSummary", True)
                    .RepeatHeaderDoc = objrow("FRepeatHeaderDoc", True)
                    .RepeatFooterDoc = objrow("FRepeatFooterDoc", True)
                    .GridLineWidth = objrow("FGridLineWidth", True)
                End With
            End If
            stg = Nothing
        Next
        ' The column list is replaced as a whole by the copy built at load, then the form drops
        ' its own reference to it.
        ModPrint.ColInfoList = Nothing
        ModPrint.ColInfoList = tmpColList
        Me.tmpColList = Nothing
        unit = Nothing
        converter = Nothing
        converterColor = Nothing
    End Sub


    Private Sub grdItem_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs) Handles grdItem.AfterRowColChange
        ' Does nothing when only the column changed or while InitItem is filling the grid;
        ' otherwise it loads the newly selected row into the editors.
        If e.NewRow = e.OldRow Or InitProcess Then Exit Sub
        FillGrdItemData(e.NewRow)
    End Sub

    ''' <summary>
    ''' Loads one grdItem row into the editor controls. The text box shows the text in its own font
    ''' and colour, and the labels describe them; a font string for 9 pt Arial, for example, shows
    ''' as "Arial 9pt". The group box caption names the item.
    ''' </summary>
    Private Sub FillGrdItemData(ByVal rowIndex As Integer)
        Dim converter As FontConverter = New FontConverter()
        Dim converterColor As ColorConverter = New ColorConverter()
        Dim objrow As EasyGrid.RowCollection.Row = Me.grdItem.Rows(rowIndex)
        With Me.txtText
            .Font = converter.ConvertFromString(objrow("FFont", True))
            Me.lblTextFontDesc.Text = .Font.Name & " " & .Font.Size & "pt"
            .ForeColor = converterColor.ConvertFromString(objrow("FColor", True))
            Me.lblTextColorDesc.Text = objrow("FColor", True)
            .Text = objrow("FText", True)
        End With
        Me.ckTextFixed.Checked = objrow("FFixed", True)
        Me.cmbTextAlign.SelectedValue = objrow("FAlign", True)
        Me.ckTextVisible.Checked = objrow("FVisible", True)
        Me.gb2.Text = "设置项：" & objrow("FItem", True)
        converterColor = Nothing
        converter = Nothing
    End Sub

    ''' <summary>
    ''' Inverse of FillGrdItemData: writes the text box's font, fore colour and text, plus the
    ''' fixed, align and visible controls, back into row rowIndex, using the same string forms that
    ''' FillGrdItemData and SaveSet parse.
    ''' </summary>
    Private Sub GetGrdItemData(ByVal rowIndex As Integer)
        Dim converter As FontConverter = New FontConverter()
        Dim converterColor As ColorConverter = New ColorConverter()
        Dim objrow As EasyGrid.RowCollection.Row = Me.grdItem.Rows(rowIndex)
        With Me.txtText
            objrow("FFont", True) = converter.ConvertToString(.Font)
            objrow("FColor", True) = converterColor.ConvertToString(.ForeColor)
            objrow("FText", True) = .Text
        End With
        objrow("FFixed", True) = Me.ckTextFixed.Checked
        objrow("FAlign", True) = Me.cmbTextAlign.SelectedValue
        objrow("FVisible", True) = Me.ckTextVisible.Checked
        converterColor = Nothing
        converter = Nothing
    End Sub


End Class
