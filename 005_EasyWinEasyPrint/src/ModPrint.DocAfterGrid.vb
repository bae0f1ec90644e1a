' Prints every control in PrintObjects whose top lies below the grid's top edge onto the shared
' print document doc, then appends up to three attached notes as flowing text. Each control's form
' position is shifted by ScrollX/ScrollY, divided by rt, and then moved by the module-level
' OffsetTop/OffsetLeft, which carry the accumulated shift from grid growth and page breaks. A
' per-type branch builds a C1DocStyle, checks the item against the body height, starts a new page
' and recomputes OffsetTop when it does not fit, and renders with direct or block calls. CurrentY
' and LastBlockY are module-level state read before and updated after each control. The control is
' held as Object and reached by late binding, which needs Option Strict Off.
Option Strict Off
Option Explicit On

Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports System.Math
Imports C1.Win.C1Report
Imports System.Windows.Forms
Imports System.Drawing
Imports Easy.Win.Utils
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports easy.win

Partial Module ModPrint
    ''' <summary>
    ''' Only Grid.Top and Grid.height are read, to skip controls at or above the grid and to measure
    ''' the gap below it. The routine depends on CurrentY and LastBlockY already describing where
    ''' earlier output ended, because both feed the first placement below the grid.
    ''' </summary>
    Private Sub GenerateDocAfterGrid(ByVal Grid As Object)

        Dim sng As Integer
        ' Every fit check compares a bottom coordinate against this body height. Assigning to
        ' Integer rounds it, so all positions in this routine are whole document units.
        sng = doc.BodyAreaSize.Height
        Dim i As Integer
        Dim defstyle As C1DocStyle
        Dim bDocNextLine As Boolean
        ' lLinesHeight sums the measured heights of the lines of a multi-line text box, so the
        ' total can be compared with the control's own height afterwards.
        Dim y, lLinesHeight As Integer

        Dim lleft, lstop As Integer

        Dim ti As MeasureInfo
        Dim o As Object
        Dim lText As String
        '<<载入报表到整体生成内存中

        Dim pLeftHead, pWidthHead, pHeightHead As Integer

        ' Each entry pairs a control (obj) with its form Top and Left. Those are read here in
        ' place of the control's own position.
        Dim asc As StruObjInfo

        Dim sCurTop As Integer
        ' ov keeps the last entry that actually rendered. After a page break it anchors the new
        ' top, so the vertical gap between consecutive controls carries over onto the next page.
        Dim ov As Object

        Dim rad As Easy.Win.Input.EasyRadioButton
        Dim rbb As RadioButton

        Dim li As LineDef
        Dim j As Integer


        '=========================

        With doc
        ' Entries are handled in PrintObjects order. Page breaks, ov and CurrentY assume each
        ' entry lies at or below the one before it.
        For Each asc In PrintObjects
            o = asc.obj
            bDocNextLine = False
            ' ti is cleared on every pass so CurrentY is only moved by a control that rendered on
            ' this pass.
            ti = Nothing
            ' The scrolled form position is converted to document units and rounded to Integer.
            ' For example, Top 120, ScrollY 30 and rt 1.5 give 100.
            lstop = (asc.Top + ScrollY) / rt
            lleft = (asc.Left + ScrollX) / rt
            lText = ""

            ' A control whose converted top is equal to or above the grid's converted top is
            ' skipped entirely. ti stays Nothing, so neither CurrentY nor ov changes.
            If lstop > (Grid.Top + ScrollY) / rt Then
                ' A positive LastBlockY means flowing output, such as the grid, ended last. The
                ' form gap between the grid's bottom and this control is then re-created below
                ' CurrentY, and only once.
                If LastBlockY > 0 Then
                    ' For example, a control at 300 with the grid at 100 and 150 high gives a gap
                    ' of 50. With CurrentY 420 the control lands at 470, and OffsetTop becomes 170
                    ' for this and every later control.
                    y = lstop - (Grid.Top + ScrollY) / rt - Grid.height / rt
                    LastBlockY = 0
                    sCurTop = CurrentY + y
                    OffsetTop = sCurTop - lstop
                    ' Clearing ov stops a later page break from measuring against a control placed
                    ' before the grid.
                    ov = Nothing
                End If


                ' Select Case True takes the first TypeOf test that matches. Unlisted controls
                ' fall to Case Else and print nothing.
                Select Case True
                    Case TypeOf o Is EasyLabel
                        defstyle = New C1DocStyle(doc)
                        defstyle.Font = o.Font
                        defstyle.TextColor = o.ForeColor
                        ' An ARGB value of -1 is opaque white. A white background is therefore not
                        ' copied, and the style keeps its own background.
                        If o.BackColor.ToArgb <> -1 Then defstyle.BackColor = o.BackColor
                        defstyle.TextAlignHorz = GetLblAlignHorz(o.TextAlign)
                        defstyle.TextAlignVert = GetLblAlignVert(o.TextAlign)
                        ' Val returns 0 for non-numeric text, so a blank or non-numeric
                        ' DB_NavigateUrl leaves the label unrotated.
                        defstyle.TextAngle = Val(o.DB_NavigateUrl)

                        ' Line spacing is only overridden for values above 1. A value of 0 or 1
                        ' keeps the style's default.
                        If o.DB_Visible > 1 Then
                            defstyle.LineSpacing = o.DB_Visible
                        End If

                        sCurTop = lstop
                        pLeftHead = lleft
                        pHeightHead = o.Height / rt
                        pWidthHead = o.Width / rt

                        sCurTop += OffsetTop
                        pLeftHead += OffsetLeft
                        lText = o.Text

                        ' Cover printing swaps the text for the same number of spaces. The box
                        ' keeps its place and size but prints no characters.
                        If PrintInfo.CoverPrint Then
                            lText = Space(Len(lText))
                        End If

                        ' Page-break repositioning, repeated in every branch: after the new page,
                        ' the top becomes the form gap between ov's bottom and this control, less
                        ' the room that was left on the old page. For example, gap 50, sng 1000
                        ' and CurrentY 980 give 50 − 20 = 30. The result is raised to
                        ' PageHeaderHeight when smaller. OffsetTop is then reset so later controls
                        ' shift by the same amount.
                        If sCurTop + pHeightHead > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If

                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If

                            OffsetTop = sCurTop - lstop
                        End If

                        ' The returned measurement feeds CurrentY after the Select. bDocNextLine
                        ' makes this label the anchor for the next page break.
                        ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)
                        bDocNextLine = True


                        ' A fresh style is built per control and disposed here, so no formatting
                        ' leaks into the next control.
                        defstyle.Dispose()
                        defstyle = Nothing

                    Case TypeOf o Is EasyTextBox, TypeOf o Is EasyDatePicker, TypeOf o Is EasyComboBox, _
                    TypeOf o Is EasyNumericBox

                        defstyle = New C1DocStyle(doc)
                        sCurTop = lstop + OffsetTop
                        pHeightHead = o.Height / rt
                        ' For non-Block follow types the fit test uses the control's bottom. Block
                        ' text flows through RenderBlockText, so only its top is tested.
                        If o.tag <> PrintFollowTypeEnum.Block Then
                            sCurTop += pHeightHead
                        End If

                        ' Same page-break repositioning as for labels, but tested on the top or
                        ' bottom chosen above without adding a further height.
                        If sCurTop > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If


                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If

                            OffsetTop = sCurTop - lstop
                        End If

                        ' The label of a compound input is placed at its own offset inside the
                        ' control, measured from lstop rather than from the bottom used in the fit
                        ' test.
                        If o.ShowLabel Then
                            lText = o.LabelText
                            defstyle.Font = o.LabelFont
                            defstyle.TextColor = o.LabelForeColor
                            defstyle.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Left
                            ' DB_FilterIndex supplies the label's rotation angle.
                            defstyle.TextAngle = o.DB_FilterIndex

                            ' The top is rebuilt from lstop here, which drops the control height
                            ' added for the fit test.
                            sCurTop = lstop + o.Label.Top / rt
                            pLeftHead = lleft + o.Label.Left / rt
                            pWidthHead = o.Label.Width / rt
                            pHeightHead = o.Label.Height / rt
                            sCurTop += OffsetTop
                            pLeftHead += OffsetLeft

                            If PrintInfo.CoverPrint Then
                                lText = Space(Len(lText))
                            End If

                            ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)

                        End If

                        ' The label style is disposed and replaced, so the field's font, alignment
                        ' and borders start from a clean style.
                        defstyle.Dispose()
                        defstyle = New C1DocStyle(doc)
                        defstyle.Font = o.Font
                        defstyle.TextColor = o.ForeColor
                        defstyle.TextAlignHorz = o.TextAlign
                        ' Unlike the label branch, line spacing is always taken from
                        ' DB_DefaultValue here.
                        defstyle.LineSpacing = o.DB_DefaultValue
                        '边界<<
                        If Not PrintInfo.CoverPrint Then
                            ' Only FixedSingle (full box) and FixedBottomLine (1pt bottom rule)
                            ' add borders. None and Fixed3D print without a border, and cover
                            ' printing suppresses borders altogether.
                            Select Case o.BorderStyle
                                Case EasyTextBox.BorderStyleEnum.None
                                Case EasyTextBox.BorderStyleEnum.FixedSingle
                                    defstyle.Borders.AllEmpty = False
                                Case EasyTextBox.BorderStyleEnum.FixedBottomLine
                                    defstyle.Borders.Bottom.WidthPt = 1
                                Case EasyTextBox.BorderStyleEnum.Fixed3D
                            End Select
                        End If
                        '>>

                        sCurTop = lstop + o.TextBox.Top / rt
                        ' The field text sits at the inner TextBox's offset within the control,
                        ' shifted by the same OffsetTop and OffsetLeft as everything else.
                        pLeftHead = lleft + o.TextBox.Left / rt
                        sCurTop += OffsetTop
                        pLeftHead += OffsetLeft
                        pWidthHead = o.TextBox.Width / rt

                        ' When ExistsMicro accepts DB_Expression, the printed value is that
                        ' expression passed through ExplainStr. Otherwise the control's current
                        ' text is printed.
                        If ExistsMicro(o.DB_Expression) Then
                            lText = o.DB_Expression
                            lText = ExplainStr(lText)
                        Else
                            lText = o.text
                        End If

                        ' BodyAreaSize.Height minus AvailableBlockFlowHeight is how far block flow
                        ' has already reached on the page. For example, body 1000 with 700
                        ' available means flow is at 300. With sCurTop 340, a 40-high empty block
                        ' first pushes the flow down to 340.
                        If o.tag = PrintFollowTypeEnum.Block Then
                            If .BodyAreaSize.Height - .AvailableBlockFlowHeight < sCurTop Then
                                .RenderBlockText("", .BodyAreaSize.Width, sCurTop - (.BodyAreaSize.Height - .AvailableBlockFlowHeight), Nothing)
                            End If

                            ' Block text takes only a width and continues from the flow position.
                            ' LastBlockY records its bottom so the next control goes through the
                            ' gap logic below the block.
                            ti = .RenderBlockText(lText, pWidthHead, Nothing, defstyle)
                            LastBlockY = ti.RenderedArea.Bottom
                        ElseIf TypeOf o Is EasyTextBox AndAlso o.MultiLine Then
                            Dim n As Integer
                            lLinesHeight = 0
                            For n = 0 To CType(o, EasyTextBox).TextBox.Lines.Length - 1
                                '处理边界
                                If Not PrintInfo.CoverPrint Then
                                    ' The single style is altered as the lines go. The first line
                                    ' loses its bottom edge when more lines follow, middle lines
                                    ' lose top and bottom, and the last line loses its top and
                                    ' gets a 1pt bottom. Together the stacked lines print as one
                                    ' continuous box.
                                    Select Case o.BorderStyle
                                        Case EasyTextBox.BorderStyleEnum.FixedSingle, EasyTextBox.BorderStyleEnum.FixedBottomLine
                                            If (n = 0) Then
                                                If CType(o, EasyTextBox).TextBox.Lines.Length > 1 Then defstyle.Borders.Bottom.WidthPt = 0
                                            ElseIf n < CType(o, EasyTextBox).TextBox.Lines.Length - 1 Then
                                                defstyle.Borders.Top.WidthPt = 0
                                                defstyle.Borders.Bottom.WidthPt = 0
                                            Else
                                                defstyle.Borders.Top.WidthPt = 0
                                                defstyle.Borders.Bottom.WidthPt = 1
                                            End If
                                    End Select
                                End If

                                lText = CType(o, EasyTextBox).TextBox.Lines(n)
                                ' An empty line becomes a single space so it measures one line
                                ' high instead of zero.
                                If lText = "" And n < CType(o, EasyTextBox).TextBox.Lines.Length Then lText = " "
                                ' A height of 0 asks for the height this text needs at the given
                                ' width. The top is advanced by that height before the fit test.
                                ti = .MeasureDirectText(lText, pWidthHead, 0, defstyle)
                                sCurTop += ti.Height
                                lLinesHeight += ti.Height
                                ' When the line overflows, n is stepped back so the same line is
                                ' retried on the new page once Next increments it. The new top is
                                ' placed 5 units below the CurrentY left by GenerateDoc(True),
                                ' plus the usual repositioning.
                                If sCurTop > sng Then
                                    n -= 1
                                    .NewPageConfigure()
                                    .NewPage()
                                    CurrentY = 0
                                    GenerateDoc(True)
                                    sCurTop = 0
                                    If ov IsNot Nothing Then
                                        sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                        sCurTop -= sng - CurrentY
                                    End If

                                    If sCurTop < PageHeaderHeight Then
                                        sCurTop = PageHeaderHeight
                                    End If

                                    sCurTop = sCurTop + CurrentY + 5
                                    OffsetTop = sCurTop - lstop
                                Else
                                    ' The line is drawn at its own top, which is the advanced
                                    ' position minus its measured height. CurrentY follows the
                                    ' bottom of the last line drawn.
                                    ti = .RenderDirectText(pLeftHead, sCurTop - ti.Height, lText, pWidthHead, 0, defstyle)
                                    CurrentY = ti.RenderedArea.Bottom
                                End If
                            Next
                            ' When the lines together measure taller than o.Height, ti is cleared
                            ' so CurrentY keeps the last line's bottom. LastBlockY set to 1 then
                            ' sends the next control through the gap logic at the start of the
                            ' loop.
                            If lLinesHeight > o.Height Then
                                ti = Nothing
                                LastBlockY = 1
                            End If
                        Else
                            ' A single-line field is clipped to the inner TextBox's height.
                            pHeightHead = o.TextBox.Height / rt
                            ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)

                        End If

                        bDocNextLine = True


                        defstyle.Dispose()
                        defstyle = Nothing

                    ' For check boxes the fit test covers the whole control before either part is
                    ' drawn. The label and box positions also subtract PageOffset.
                    Case TypeOf o Is EasyCheckBox
                        pHeightHead = o.Height / rt
                        sCurTop = lstop
                        pLeftHead = lleft
                        sCurTop += OffsetTop
                        pLeftHead += OffsetLeft
                        If sCurTop + pHeightHead > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If

                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If

                            OffsetTop = sCurTop - lstop
                        End If

                        If o.ShowLabel Then
                            defstyle = New C1DocStyle(doc)
                            defstyle.Font = o.LabelFont
                            defstyle.TextColor = o.LabelForeColor
                            defstyle.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Left

                            sCurTop = lstop + o.Label.Top / rt
                            pLeftHead = lleft + o.Label.Left / rt
                            pWidthHead = o.Label.Width / rt
                            pHeightHead = o.Label.Height / rt
                            sCurTop += OffsetTop - PageOffset
                            pLeftHead += OffsetLeft
                            lText = o.LabelText

                            If PrintInfo.CoverPrint Then
                                lText = Space(Len(lText))
                            End If

                            ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)
                            defstyle.Dispose()
                            defstyle = Nothing
                        End If
                        sCurTop = lstop + o.CheckBox.Top / rt
                        pLeftHead = lleft + o.CheckBox.Left / rt
                        sCurTop += OffsetTop - PageOffset
                        pLeftHead += OffsetLeft
                        pWidthHead = o.CheckBox.Width / rt
                        pHeightHead = o.CheckBox.Height / rt

                        defstyle = New C1DocStyle(doc)
                        defstyle.Font = o.Font
                        defstyle.TextAlignHorz = o.TextAlign
                        defstyle.TextColor = o.ForeColor
                        '调整边界
                        If Not PrintInfo.CoverPrint Then
                            Select Case o.BorderStyle
                                Case EasyTextBox.BorderStyleEnum.None
                                Case EasyTextBox.BorderStyleEnum.FixedSingle
                                    defstyle.Borders.AllEmpty = False
                                Case EasyTextBox.BorderStyleEnum.FixedBottomLine
                                    defstyle.Borders.Bottom.WidthPt = 1
                                    ' A bottom rule gets 2 extra units of height so the border
                                    ' does not cut into the text.
                                    pHeightHead += 2
                                Case EasyTextBox.BorderStyleEnum.Fixed3D
                            End Select
                        End If
                        '>>
                        lText = "□" & o.Text

                        ' The text is printed behind a box glyph. When Value equals 1, a tick is
                        ' drawn at the same position and style, overprinting the box.
                        ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)
                        If o.Value = 1 Then
                            .RenderDirectText(pLeftHead, sCurTop, "√", pWidthHead, pHeightHead, defstyle)
                        End If
                        defstyle.Dispose()
                        defstyle = Nothing

                        bDocNextLine = True

                    ' For radio groups, the first fit test checks only the group's top. Each
                    ' option is tested again below.
                    Case TypeOf o Is EasyRadioButton
                        rad = o
                        defstyle = New C1DocStyle(doc)

                        sCurTop = lstop + OffsetTop
                        pHeightHead = rad.Height / rt
                        If sCurTop > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If

                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If
                            OffsetTop = sCurTop - lstop
                        End If

                        ' Width and height are reset so no size left by an earlier control reaches
                        ' the label render.
                        pWidthHead = 0
                        pHeightHead = 0
                        If rad.ShowLabel Then
                            defstyle.Font = rad.LabelFont
                            defstyle.TextColor = rad.LabelForeColor

                            sCurTop = lstop + o.Label.Top / rt
                            pLeftHead = lleft + o.Label.Left / rt
                            pWidthHead = o.Label.Width / rt
                            pHeightHead = o.Label.Height / rt
                            sCurTop += OffsetTop - PageOffset
                            pLeftHead += OffsetLeft
                            lText = rad.LabelText

                            If PrintInfo.CoverPrint Then
                                lText = Space(Len(lText))
                            End If

                            ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)
                        End If
                        defstyle.Font = rad.Font
                        defstyle.TextColor = rad.ForeColor
                        '调整边界
                        If Not PrintInfo.CoverPrint Then
                            Select Case rad.BorderStyle
                                Case EasyRadioButton.BorderStyleEnum.None
                                Case EasyRadioButton.BorderStyleEnum.FixedSingle
                                    defstyle.Borders.AllEmpty = False
                                Case EasyRadioButton.BorderStyleEnum.FixedBottomLine
                                    defstyle.Borders.Bottom.WidthPt = 1
                                Case EasyRadioButton.BorderStyleEnum.Fixed3D
                            End Select
                        End If
                        '>>

                        For i = 0 To rad.RadioButtons.Count - 1
                            ' Each option gets a filled or empty circle glyph according to its
                            ' Checked state.
                            If rad.RadioButtons(i).Checked Then
                                lText = "⊙" & rad.RadioButtons(i).Text
                            Else
                                lText = "〇" & rad.RadioButtons(i).Text
                            End If
                            rbb = rad.RadioButtons(i).RadioButton

                            ' Each option is positioned from its inner RadioButton's offset inside
                            ' the group.
                            pLeftHead = lleft + rbb.Left / rt + OffsetLeft
                            sCurTop = lstop + rbb.Top / rt + OffsetTop - PageOffset
                            pWidthHead = rbb.Width / rt
                            pHeightHead = rbb.Height / rt

                            ' Testing every option means a group can split across pages. The top
                            ' is rebuilt afterwards so the option uses any OffsetTop set by the
                            ' break.
                            If sCurTop + pHeightHead > sng Then
                                .NewPageConfigure()
                                .NewPage()
                                sCurTop = 0
                                If ov IsNot Nothing Then
                                    sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                    sCurTop -= sng - CurrentY
                                End If


                                If sCurTop < PageHeaderHeight Then
                                    sCurTop = PageHeaderHeight
                                End If
                                OffsetTop = sCurTop - lstop
                            End If

                            sCurTop = lstop + rbb.Top / rt + OffsetTop - PageOffset

                            ti = .RenderDirectText(pLeftHead, sCurTop, lText, pWidthHead, pHeightHead, defstyle)
                        Next

                        bDocNextLine = True
                        defstyle.Dispose()
                        defstyle = Nothing

                        bDocNextLine = True

                    ' Images and both barcode kinds share placement and a fit test based on the
                    ' control's full height.
                    Case TypeOf o Is EasyImage, TypeOf o Is BarCode, TypeOf o Is BarCode2
                        defstyle = New C1DocStyle(doc)
                        sCurTop = lstop
                        pLeftHead = lleft
                        pWidthHead = o.Width / rt
                        pHeightHead = o.Height / rt
                        sCurTop += OffsetTop
                        pLeftHead += OffsetLeft

                        '根据控件属性设置定位方式
                        'AutoSize,Normal
                        '自动调整边框以适应图像的大小
                        '像素按其实际尺寸显示
                        '以上设置:Best
                        Select Case o.SizeMode
                            ' The control's SizeMode is mapped onto the image alignment. Normal
                            ' and AutoSize use best fit without stretching, StretchImage only
                            ' turns off best fit, and CenterImage and Zoom centre the picture.
                            ' Zoom additionally stretches in both directions.
                            Case PictureBoxSizeMode.Normal, PictureBoxSizeMode.AutoSize
                                defstyle.ImageAlign.BestFit = True
                                defstyle.ImageAlign.StretchHorz = False
                                defstyle.ImageAlign.StretchVert = False
                                'StretchImage
                                '拉伸图像以适合控件的大小
                                'Stretch
                            Case PictureBoxSizeMode.StretchImage
                                defstyle.ImageAlign.BestFit = False
                                'CenterImage
                                '图像位于控件的中心
                                'CenterImage
                            Case PictureBoxSizeMode.CenterImage
                                defstyle.ImageAlign.BestFit = True
                                defstyle.ImageAlign.StretchHorz = False
                                defstyle.ImageAlign.StretchVert = False
                                defstyle.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                                defstyle.ImageAlign.AlignVert = ImageAlignVertEnum.Middle
                                '缩放图像但保持其原始高宽比
                                'Zoom
                            Case PictureBoxSizeMode.Zoom
                                defstyle.ImageAlign.StretchHorz = True
                                defstyle.ImageAlign.StretchVert = True
                                defstyle.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                                defstyle.ImageAlign.AlignVert = ImageAlignVertEnum.Middle
                        End Select
                        '>>

                        If TypeOf o Is EasyImage Then
                            ' Any nonzero BorderStyle on an EasyImage draws all four edges.
                            If o.BorderStyle <> 0 Then
                                defstyle.Borders.AllEmpty = False

                            End If
                        End If

                        If sCurTop + pHeightHead > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If

                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If
                            OffsetTop = sCurTop - lstop
                        End If

                        ' A BarCode supplies its picture through GetImage as a bitmap. EasyImage
                        ' and BarCode2 are read through their image property.
                        If TypeOf o Is BarCode Then
                            ti = .RenderDirectImage(pLeftHead, sCurTop, o.GetImage(Imaging.ImageFormat.Bmp), pWidthHead, pHeightHead, defstyle)
                        Else
                            ti = .RenderDirectImage(pLeftHead, sCurTop, o.image, pWidthHead, pHeightHead, defstyle)
                        End If


                        bDocNextLine = True

                        defstyle.Dispose()
                        defstyle = Nothing


                    ' A line's fit test uses its height, and its top subtracts PageOffset, like
                    ' check boxes.
                    Case TypeOf o Is Line
                        sCurTop = lstop
                        pLeftHead = lleft
                        sCurTop += OffsetTop - PageOffset
                        pLeftHead += OffsetLeft

                        If sCurTop + o.Height / rt > sng Then
                            .NewPageConfigure()
                            .NewPage()
                            sCurTop = 0
                            If ov IsNot Nothing Then
                                sCurTop = lstop - (ov.obj.height + ov.Top + ScrollY) / rt
                                sCurTop -= sng - CurrentY
                            End If
                            If sCurTop < PageHeaderHeight Then
                                sCurTop = PageHeaderHeight
                            End If
                            OffsetTop = sCurTop - lstop
                        End If

                        ' RenderDirectLine takes two end points, so pWidthHead and pHeightHead
                        ' hold the far x and y here, not a size. A horizontal line keeps y fixed,
                        ' and a vertical one keeps x fixed.
                        If o.LineStyle = Line.LineStyleEnum.Horizontal Then
                            pWidthHead = o.Width / rt + pLeftHead
                            pHeightHead = sCurTop
                        Else
                            pWidthHead = pLeftHead
                            pHeightHead = o.Height / rt + sCurTop
                        End If

                        li = New LineDef(o.BorderColor, o.BorderWidth)
                        ' Every dash style other than Solid prints as 5-unit dashes every 10
                        ' units. For example, x from 100 to 130 draws 100–105, 110–115 and
                        ' 120–125, then stops because 135 is beyond 130.
                        If o.DashStyle = Drawing2D.DashStyle.Solid Then
                            ti = doc.RenderDirectLine(pLeftHead, sCurTop, pWidthHead, pHeightHead, li)
                        ElseIf o.LineStyle = Line.LineStyleEnum.Horizontal Then
                            j = pLeftHead
                            Do Until j + 5 > pWidthHead
                                ti = doc.RenderDirectLine(j, pHeightHead, j + 5, pHeightHead, li)
                                j += 10
                            Loop
                        Else
                            j = sCurTop
                            Do Until j + 5 > pHeightHead
                                ti = doc.RenderDirectLine(pLeftHead, j, pWidthHead, j + 5, li)
                                j += 10
                            Loop
                        End If

                        li = Nothing
                        bDocNextLine = True

                    Case Else

                End Select
            End If
            ' CurrentY moves to the bottom of the last piece this control rendered. For a check
            ' box that is the box text, not the tick, and for a radio group it is the last option.
            If Not IsNothing(ti) Then
                CurrentY = ti.RenderedArea.Top + ti.Height
            End If

            ' Only controls that rendered become ov. Skipped and unlisted controls never anchor a
            ' page break.
            If bDocNextLine Then
                ov = asc
            End If


        Next

        ' If direct rendering ended past the body height, a new page is started before block flow
        ' resumes.
        If .BodyAreaSize.Height - CurrentY < 0 Then
            .NewPageConfigure()
            .NewPage()
        End If
        ' This empty block moves the flow position to CurrentY, minus the flow already used and
        ' the page header height. The notes that follow then start below the last control.
        .RenderBlockText("", .PrintableAreaSize.Width, CurrentY - (.BodyAreaSize.Height - .AvailableBlockFlowHeight) - .PageHeader.Height, Nothing)


        ' One style serves all three notes. Each note overwrites font, colour, alignment and top
        ' spacing before rendering.
        defstyle = New C1DocStyle(doc)

        '注意事项1
        If PrintInfo.AttachNote1.Text <> "" AndAlso PrintInfo.AttachNote1.Visible Then
            defstyle.Font = PrintInfo.AttachNote1.Font
            defstyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote1.Color, Color.Black)
            defstyle.TextAlignHorz = PrintInfo.AttachNote1.Align
            defstyle.Spacing.TopStr = "1mm"

            lText = PrintInfo.AttachNote1.Text
            lText = ExplainStr(lText)

            ' Each note flows after the previous output with 1mm above it. LastBlockY and CurrentY
            ' are left at the end of the last note printed, for any output that follows.
            ti = .RenderBlockText(lText, defstyle)
            LastBlockY = ti.RenderedArea.Bottom
            CurrentY = ti.RenderedArea.Top + ti.Height
        End If

        ' Second note, handled exactly like the first and placed after it.
        If PrintInfo.AttachNote2.Text <> "" AndAlso PrintInfo.AttachNote2.Visible Then

            defstyle.Font = PrintInfo.AttachNote2.Font
            defstyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote2.Color, Color.Black)
            defstyle.TextAlignHorz = PrintInfo.AttachNote2.Align
            defstyle.Spacing.TopStr = "1mm"

            lText = PrintInfo.AttachNote2.Text
            lText = ExplainStr(lText)

            ti = .RenderBlockText(lText, defstyle)
            LastBlockY = ti.RenderedArea.Bottom
            CurrentY = ti.RenderedArea.Top + ti.Height
        End If

        ' Third note, handled the same way and placed last.
        If PrintInfo.AttachNote3.Text <> "" AndAlso PrintInfo.AttachNote3.Visible Then
            defstyle.Font = PrintInfo.AttachNote3.Font
            defstyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote3.Color, Color.Black)
            defstyle.TextAlignHorz = PrintInfo.AttachNote3.Align
            defstyle.Spacing.TopStr = "1mm"

            lText = PrintInfo.AttachNote3.Text

            lText = ExplainStr(lText)

            ti = .RenderBlockText(lText, defstyle)
            LastBlockY = ti.RenderedArea.Bottom
            CurrentY = ti.RenderedArea.Top + ti.Height
        End If

        ' The shared note style is disposed whether or not any note printed.
        defstyle.Dispose()
        defstyle = Nothing
        End With

        '=========================

        '>>
    End Sub


End Module
