' Lays out a print document from a designed form. It flows the title and up to three subtitles as
' blocks, then walks PrintObjects in order and draws each supported control at its designed
' position, then flows up to three closing notes. Designed coordinates are shifted by ScrollY and
' ScrollX, divided by rt, and moved by the module-level OffsetTop, OffsetLeft and PageOffset.
' OffsetTop is reset whenever a page break or a growing flowed block pushes content down, so later
' objects keep their designed spacing. CurrentY holds the bottom of the last rendered item, and
' LastBlockY flags that the next object must be placed relative to it rather than at its designed
' top. When a multi-line text field breaks onto a new page after a grid, GenerateDoc calls itself
' with EndByGrid set, and GridPrecedes decides whether that happens.
Imports C1.Win.C1Report
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports Microsoft.VisualBasic.Compatibility
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Partial Module ModPrint


    ''' <summary>
    ''' EndByGrid is True only on the re-entrant call made from the multi-line text branch. It gives
    ''' the first object a header-based OffsetTop and makes the loop stop at the first grid. With
    ''' the default False, everything is rendered, including the closing notes.
    ''' </summary>
    Private Sub GenerateDoc(Optional ByVal EndByGrid As Boolean = False)
        ' The body size is read once here, and every page-break test below compares against
        ' PageBodyHeight. The later block-flow calculations read doc.BodyAreaSize again.
        Dim PageBody As SizeF = doc.BodyAreaSize
        Dim i As Integer
        Dim DocStyle As C1DocStyle
        Dim PageBodyHeight As Integer = CInt(PageBody.Height)
        Dim ParentA As Integer
        Dim ParentL As Integer
        Dim oo As Object
        Dim LastLeft As Integer
        Dim LastTop As Integer
        Dim strText As String
        Dim Rendered As Boolean
        Dim Gap As Integer
        Dim blk As MeasureInfo
        Dim PreBlk As Object
        Dim ObjH As Integer
        Dim ObjW As Integer
        Dim obj As StruObjInfo
        Dim LineCount As Integer
        Dim LineIndex As Integer
        Dim rbo As EasyRadioButton
        Dim rbt As RadioButton
        Dim ld As LineDef
        Dim DashX As Integer
        Dim DashY As Integer

        ' GridByEnd keeps the caller's flag for the grid case, because EndByGrid itself is cleared
        ' once it has adjusted the first object's OffsetTop.
        Dim GridByEnd As Boolean

        GridByEnd = EndByGrid

        DocStyle = New C1DocStyle(doc)
        ' CurrentY starts at the top of the body. Each rendered title moves it down so the first
        ' object can be placed under the titles.
        CurrentY = 0
        ' Each title block is drawn only when it has text and is visible. It flows with the
        ' document, so its top depends on what came before it. When ColorPrint is False the text
        ' is forced to black. The title gets 5mm above and 2mm below; the subtitles get 1mm on
        ' each side.
        If PrintInfo.Title.Text <> "" AndAlso PrintInfo.Title.Visible Then
            DocStyle.Font = PrintInfo.Title.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.Title.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.Title.Align
            DocStyle.Spacing.TopStr = "5mm"
            DocStyle.Spacing.BottomStr = "2mm"
            strText = PrintInfo.Title.Text
            ' The text passes through ExplainStr before rendering, so the block's height follows
            ' the transformed text rather than the raw text.
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            ' Setting LastBlockY marks that a flowed block was just drawn. Because PreBlk is still
            ' Nothing at that point, the first object is then placed at CurrentY instead of at its
            ' designed top.
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        If PrintInfo.SubTitle1.Text <> "" AndAlso PrintInfo.SubTitle1.Visible Then
            DocStyle.Font = PrintInfo.SubTitle1.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.SubTitle1.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.SubTitle1.Align
            DocStyle.Spacing.TopStr = "1mm"
            DocStyle.Spacing.BottomStr = "1mm"
            strText = PrintInfo.SubTitle1.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        If PrintInfo.SubTitle2.Text <> "" AndAlso PrintInfo.SubTitle2.Visible Then
            DocStyle.Font = PrintInfo.SubTitle2.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.SubTitle2.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.SubTitle2.Align
            DocStyle.Spacing.TopStr = "1mm"
            DocStyle.Spacing.BottomStr = "1mm"
            strText = PrintInfo.SubTitle2.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        If PrintInfo.SubTitle3.Text <> "" AndAlso PrintInfo.SubTitle3.Visible Then
            DocStyle.Font = PrintInfo.SubTitle3.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.SubTitle3.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.SubTitle3.Align
            DocStyle.Spacing.TopStr = "1mm"
            DocStyle.Spacing.BottomStr = "1mm"
            strText = PrintInfo.SubTitle3.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        ' One style object serves all four title blocks and is released here. Each object branch
        ' below creates and releases its own style.
        DocStyle.Dispose()
        DocStyle = Nothing
        ' PrintObjects is walked in list order. The list order, not the designed Top, decides
        ' which object becomes PreBlk for the next one.
        For Each obj In PrintObjects
            oo = obj.obj
            ' Designed positions are shifted by the scroll offsets and divided by rt. OffsetTop
            ' and OffsetLeft are added later, inside each branch.
            ParentA = CInt((obj.Top + ScrollY) / rt)
            ParentL = CInt((obj.Left + ScrollX) / rt)
            strText = ""
            ' For Report templates the object's own Top and Left are ignored. Positioning then
            ' comes only from the offsets and the sub-control positions.
            If PrintTypeID = PrintTemplateTypeEnum.Report Then
                ParentA = 0
                ParentL = 0
            End If
            ' blk is cleared so that, after the Select, only a branch that produced a render
            ' result moves CurrentY.
            Rendered = False
            blk = Nothing


            ' After a flowed block, the designed layout no longer matches the page, so the object
            ' keeps its designed gap to the previous rendered object's bottom and starts from
            ' CurrentY. Example: ParentA is 100, and the previous object's top is 60 and height 20
            ' after scroll and rt, so Gap is 20. With CurrentY at 150, LastTop becomes 170 and
            ' OffsetTop becomes 70, which every later object inherits.
            If LastBlockY > 0 Then
                If Not IsNothing(PreBlk) Then
                    Gap = ParentA - (PreBlk.Top + ScrollY) / rt - PreBlk.obj.height / rt
                    LastBlockY = 0


                    LastTop = CurrentY + Gap
                    OffsetTop = LastTop - ParentA
                    PreBlk = Nothing
                Else
                    LastBlockY = 0


                    LastTop = CurrentY
                    OffsetTop = LastTop - ParentA
                End If


            End If




            ' Only the first object of a re-entrant call gets this OffsetTop, taken from
            ' PageHeaderHeight and FirstMarginTop. The flag is then cleared so that later objects
            ' follow the normal offset rules.
            If EndByGrid Then
                OffsetTop = PageHeaderHeight - FirstMarginTop
                EndByGrid = False
            End If


            ' Select Case True runs the first Case whose TypeOf test matches. An object of any
            ' other type draws nothing and leaves Rendered False, so it never becomes PreBlk.
            Select Case True
                Case TypeOf oo Is EasyLabel
                    DocStyle = New C1DocStyle(doc)

                    ' oo is declared As Object, so these members are resolved at run time. A
                    ' control that lacks one of them raises an error at this point.
                    DocStyle.Font = oo.Font
                    DocStyle.TextColor = oo.ForeColor

                    ' DB_Visible values above 1 become the label's line spacing. Values of 0 and 1
                    ' keep the style's default spacing.
                    If oo.DB_Visible > 1 Then
                        DocStyle.LineSpacing = oo.DB_Visible
                    End If


                    ' ToArgb of opaque white is -1, so a white background is left unfilled and
                    ' only other colors are painted.
                    If oo.BackColor.ToArgb <> -1 Then
                        DocStyle.BackColor = oo.BackColor
                    End If

                    ' The label's single TextAlign value is split into a horizontal and a vertical
                    ' alignment by GetLblAlignHorz and GetLblAlignVert.
                    DocStyle.TextAlignHorz = GetLblAlignHorz(oo.TextAlign)
                    DocStyle.TextAlignVert = GetLblAlignVert(oo.TextAlign)
                    ' The text angle is read with Val from DB_NavigateUrl. Text that does not
                    ' start with a number therefore gives an angle of 0.
                    DocStyle.TextAngle = Val(oo.DB_NavigateUrl)
                    ' Labels subtract PageOffset here. The input-field and radio-button branches
                    ' first test for a page break without it.
                    LastTop = CInt(ParentA + OffsetTop - PageOffset)
                    LastLeft = ParentL + OffsetLeft


                    ObjH = CInt(oo.Height / rt)
                    ObjW = CInt(oo.Width / rt)
                    strText = oo.text
                    ' With CoverPrint the text is replaced by the same number of spaces. The box
                    ' is still laid out and sized, but no characters are printed.
                    If PrintInfo.CoverPrint Then
                        strText = Space(Len(strText))
                    End If

                    ' A page break happens when the label's bottom passes the body height. On the
                    ' new page the label keeps its designed gap to PreBlk's bottom, reduced by the
                    ' space left unused at the foot of the previous page, and it never starts
                    ' above PageHeaderHeight. Example: ParentA is 800, PreBlk's bottom is 780,
                    ' PageBodyHeight is 1000 and CurrentY is 990, so LastTop = 20 - 10 = 10, which
                    ' is then raised to PageHeaderHeight if that is larger. OffsetTop then shifts
                    ' every later object by the same amount.
                    If (LastTop + ObjH > PageBodyHeight) Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If

                    ' RenderDirectText draws at the given absolute position. The empty
                    ' RenderBlockText spacer calls elsewhere are what move the block flow down;
                    ' CurrentY is updated from blk after the Select.
                    blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                    Rendered = True
                    DocStyle.Dispose()
                    DocStyle = Nothing
                ' Input fields are drawn as an optional caption plus the value box, each placed at
                ' its own sub-control position inside the designed control.
                Case TypeOf oo Is EasyTextBox, TypeOf oo Is EasyDatePicker, TypeOf oo Is EasyComboBox, TypeOf oo Is EasyNumericBox
                    LastTop = CInt(ParentA + OffsetTop)
                    ObjH = CInt(oo.Height / rt)
                    ' The page-break test uses the field's bottom, except for Block fields. Those
                    ' test only their top, because their text is rendered as flowing block text.
                    If oo.tag <> PrintFollowTypeEnum.Block Then
                        LastTop = LastTop + ObjH
                    End If
                    If (LastTop > PageBodyHeight) Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If
                    ' ShowLabel is converted with CBool. The caption's position adds the caption's
                    ' own Top and Left inside the control.
                    If CBool(oo.ShowLabel) Then
                        DocStyle = New C1DocStyle(doc)
                        DocStyle.Font = oo.LabelFont
                        DocStyle.TextColor = oo.LabelForeColor
                        DocStyle.TextAlignHorz = 0
                        DocStyle.TextAlignVert = 2
                        LastTop = CInt(ParentA + oo.Label.Top / rt + OffsetTop - PageOffset)
                        LastLeft = ParentL + oo.Label.Left / rt + OffsetLeft
                        ObjW = CInt(oo.Label.Width / rt)
                        ObjH = CInt(oo.Label.Height / rt)
                        strText = oo.LabelText
                        If PrintInfo.CoverPrint Then
                            strText = Space(Len(strText))
                        End If
                        blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                        DocStyle.Dispose()
                        DocStyle = Nothing
                    End If
                    ' A new style is built for the value. Its angle comes from DB_FilterIndex and
                    ' its line spacing from Val(DB_DefaultValue).
                    DocStyle = New C1DocStyle(doc)
                    DocStyle.Font = oo.Font
                    DocStyle.TextColor = oo.ForeColor
                    DocStyle.TextAlignHorz = oo.TextAlign
                    DocStyle.TextAngle = oo.DB_FilterIndex
                    DocStyle.LineSpacing = Val(oo.DB_DefaultValue)
                    LastTop = CInt(ParentA + oo.TextBox.Top / rt + OffsetTop - PageOffset)
                    LastLeft = ParentL + oo.TextBox.Left / rt + OffsetLeft
                    ' Under CoverPrint the field's value is still printed, but it gets no border.
                    If Not PrintInfo.CoverPrint Then
                        Select Case oo.BorderStyle
                            Case EasyTextBox.BorderStyleEnum.None, EasyTextBox.BorderStyleEnum.None
                                '啥都不做
                            Case EasyTextBox.BorderStyleEnum.FixedSingle, EasyTextBox.BorderStyleEnum.FixedSingle
                                DocStyle.Borders.AllEmpty = False
                            Case EasyTextBox.BorderStyleEnum.FixedBottomLine, EasyTextBox.BorderStyleEnum.FixedBottomLine
                                DocStyle.Borders.Bottom.WidthPt = 1
                        End Select
                    End If
                    ObjW = CInt(oo.TextBox.Width / rt)


                    ' When ExistsMicro accepts DB_Expression, the printed value is that expression
                    ' passed through ExplainStr instead of the control's current text.
                    If ExistsMicro(oo.DB_Expression) Then
                        strText = oo.DB_Expression
                        strText = ExplainStr(strText)
                    Else
                        strText = oo.text
                    End If
                    ' Block fields go into the flowing block area. If the flow has used less
                    ' height than LastTop, an empty block of the missing height is rendered first
                    ' so the text starts at LastTop. For example, if the flow has used 300 and
                    ' LastTop is 420, a 120-high spacer is added.
                    If oo.tag = PrintFollowTypeEnum.Block Then
                        If doc.BodyAreaSize.Height - doc.AvailableBlockFlowHeight < LastTop Then
                            doc.RenderBlockText("", doc.BodyAreaSize.Width, LastTop - (doc.BodyAreaSize.Height - doc.AvailableBlockFlowHeight), Nothing)
                        End If


                        ExplainSpecFormat(oo, DocStyle, strText)

                        blk = doc.RenderBlockText(strText, ObjW, Nothing, DocStyle)
                        ' Block text can grow past the designed height. Setting LastBlockY makes
                        ' the next object follow this block's bottom by the gap rule.
                        LastBlockY = CInt(blk.RenderedArea.Bottom)
                    ElseIf (TypeOf oo Is EasyTextBox _
                    AndAlso oo.MultiLine) And oo.DB_Filter Then

                        ' Multi-line text boxes with DB_Filter set are printed one line at a time
                        ' so they can split across pages. LineCount adds up the measured line
                        ' heights.
                        LineCount = 0
                        strText = CType(oo, EasyTextBox).TextBox.Text

                        ExplainSpecFormat(oo, DocStyle, strText)
                        ' The formatted text is written back into the inner TextBox so that its
                        ' Lines array, iterated below, matches it. The control keeps this new text
                        ' afterwards.
                        CType(oo, EasyTextBox).TextBox.Text = strText

                        For LineIndex = 0 To CType(oo, EasyTextBox).TextBox.Lines.Length - 1
                            ' For framed fields, each line gets only part of the border so the
                            ' lines read as one box. The first line drops its bottom edge when
                            ' more lines follow, middle lines drop top and bottom, and the last
                            ' line keeps a 1pt bottom. The style is shared across iterations, so
                            ' these settings carry over to later lines.
                            If Not PrintInfo.CoverPrint AndAlso (oo.BorderStyle = EasyTextBox.BorderStyleEnum.FixedSingle OrElse oo.BorderStyle = EasyTextBox.BorderStyleEnum.FixedBottomLine) Then
                                If LineIndex = 0 Then
                                    If CType(oo, EasyTextBox).TextBox.Lines.Length > 1 Then
                                        DocStyle.Borders.Bottom.WidthPt = 0
                                    End If


                                ElseIf LineIndex < CType(oo, EasyTextBox).TextBox.Lines.Length - 1 Then
                                    DocStyle.Borders.Top.WidthPt = 0
                                    DocStyle.Borders.Bottom.WidthPt = 0
                                Else
                                    DocStyle.Borders.Top.WidthPt = 0
                                    DocStyle.Borders.Bottom.WidthPt = 1
                                End If
                            End If
                            strText = CType(oo, EasyTextBox).TextBox.Lines(LineIndex)
                            ' Empty lines become a single space so they are measured with a line's
                            ' height and keep the vertical spacing.
                            If strText = "" And LineIndex < CType(oo, EasyTextBox).TextBox.Lines.Length Then
                                strText = " "
                            End If
                            ' Each line is measured first, with height 0, so its wrapped height at
                            ' width ObjW decides whether it fits. LastTop tracks the line's
                            ' bottom.
                            blk = doc.MeasureDirectText(strText, ObjW, 0, DocStyle)
                            LastTop += blk.Height
                            LineCount += blk.Height
                            ' On overflow the line is not drawn. LineIndex is stepped back so that
                            ' Next retries the same line on the new page, where its height is
                            ' added to LastTop again.
                            If (LastTop > PageBodyHeight) Then
                                LineIndex -= 1
                                doc.NewPageConfigure()
                                doc.NewPage()
                                ' CurrentY is reset so the placement below starts from the top of
                                ' the new page, unless the re-entrant call fills part of that page
                                ' first.
                                CurrentY = 0


                                ' When a grid comes before this field, a re-entrant call starts
                                ' the new page. It renders the titles
                                ' and the objects from the start of PrintObjects again, then
                                ' returns at the first grid without adding closing notes. It also
                                ' updates CurrentY, OffsetTop and LastBlockY, which this loop then
                                ' uses. PreBlk is local, so it is unchanged here.
                                If GridPrecedes(obj) Then
                                    GenerateDoc(True)
                                End If
                                ' The new-page top follows the same gap rule used by the other
                                ' branches, then adds CurrentY plus 5.
                                LastTop = 0


                                If Not PreBlk Is Nothing Then
                                    LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                                    LastTop = LastTop - (PageBodyHeight - CurrentY)
                                End If
                                If LastTop < PageHeaderHeight Then

                                    LastTop = PageHeaderHeight
                                End If
                                LastTop = LastTop + CurrentY + 5
                            Else
                                ' Each line is drawn at LastTop minus its height, because LastTop
                                ' has already been advanced past the line.
                                blk = doc.RenderDirectText(LastLeft, LastTop - blk.Height, strText, ObjW, 0, DocStyle)
                                CurrentY = CInt(blk.RenderedArea.Bottom)

                            End If
                        Next

                        ' If the lines took more height than the designed control, blk is cleared
                        ' so CurrentY keeps the last line's bottom from the loop. LastBlockY 1
                        ' then makes the next object follow by the gap rule. Example: with a
                        ' designed height of 60, four 20-high lines total 80, so later objects
                        ' move down.
                        If LineCount > oo.Height / rt Then
                            blk = Nothing
                            LastBlockY = 1
                        End If
                    Else
                        ' Single-line fields are drawn into a box of the inner text box's designed
                        ' height. LastBlockY is not set, so later objects keep their designed
                        ' positions.
                        ObjH = CInt(oo.TextBox.Height / rt)
                        ExplainSpecFormat(oo, DocStyle, strText)
                        blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                    End If

                    Rendered = True
                    DocStyle.Dispose()
                    DocStyle = Nothing

                ' Check boxes print an optional caption, then a box glyph followed by the text.
                ' The page test uses the control's bottom, including PageOffset.
                Case TypeOf oo Is EasyCheckBox

                    LastTop = CInt(ParentA + OffsetTop - PageOffset)
                    LastLeft = ParentL + OffsetLeft
                    ObjH = CInt(oo.Height / rt)

                    If (LastTop + ObjH > PageBodyHeight) Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If

                    If CBool(oo.ShowLabel) Then
                        DocStyle = New C1DocStyle(doc)

                        DocStyle.Font = oo.LabelFont
                        DocStyle.TextColor = oo.LabelForeColor


                        DocStyle.TextAlignHorz = 0
                        DocStyle.TextAlignVert = 2
                        LastTop = CInt(ParentA + oo.Label.Top / rt + OffsetTop - PageOffset)
                        LastLeft = ParentL + oo.Label.Left / rt + OffsetLeft
                        ObjW = CInt(oo.Label.Width / rt)
                        ObjH = CInt(oo.Label.Height / rt)
                        strText = oo.LabelText
                        If PrintInfo.CoverPrint Then
                            strText = Space(Len(strText))
                        End If

                        blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                        DocStyle.Dispose()
                        DocStyle = Nothing
                    End If
                    LastTop = ParentA + oo.CheckBox.Top / rt + OffsetTop - PageOffset
                    LastLeft = ParentL + oo.CheckBox.Left / rt + OffsetLeft
                    ObjW = CInt(oo.CheckBox.Width / rt)
                    ObjH = CInt(oo.CheckBox.Height / rt)
                    DocStyle = New C1DocStyle(doc)
                    DocStyle.Font = oo.Font
                    DocStyle.TextAlignHorz = oo.TextAlign
                    DocStyle.TextColor = oo.ForeColor
                    If Not PrintInfo.CoverPrint Then
                        ' Under CoverPrint no border is set. FixedBottomLine also adds 2 to the
                        ' box height, and Fixed3D leaves the style unchanged.
                        Select Case oo.BorderStyle
                            Case EasyTextBox.BorderStyleEnum.None
                                '啥都不做
                            Case EasyTextBox.BorderStyleEnum.FixedSingle
                                DocStyle.Borders.AllEmpty = False
                            Case EasyTextBox.BorderStyleEnum.FixedBottomLine
                                DocStyle.Borders.Bottom.WidthPt = 1
                                ObjH = ObjH + 2
                            Case EasyTextBox.BorderStyleEnum.Fixed3D
                        End Select
                    End If

                    ' The box glyph is drawn before the text. When Value is 1, a check mark is
                    ' drawn over the same rectangle with the same style; any other value leaves
                    ' the box empty.
                    strText = "□" & oo.Text
                    blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                    If oo.Value = 1 Then
                        doc.RenderDirectText(LastLeft, LastTop, "√", ObjW, ObjH, DocStyle)
                    End If

                    DocStyle.Dispose()
                    DocStyle = Nothing
                    Rendered = True

                ' A radio group uses one style for both caption and options. The first page test
                ' uses only the group's top, without PageOffset; each option is tested again by
                ' its own bottom further below.
                Case TypeOf oo Is EasyRadioButton
                    rbo = CType(oo, EasyRadioButton)
                    DocStyle = New C1DocStyle(doc)
                    LastTop = CInt(ParentA + OffsetTop)
                    ObjH = CInt(rbo.Height / rt)
                    If (LastTop > PageBodyHeight) Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0

                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If


                    ' ObjW and ObjH are zeroed so no size from the previous object carries into
                    ' the caption or the options.
                    ObjW = 0
                    ObjH = 0

                    If rbo.ShowLabel Then
                        DocStyle.Font = rbo.LabelFont
                        DocStyle.TextColor = rbo.LabelForeColor
                        DocStyle.TextAlignHorz = 0
                        DocStyle.TextAlignVert = 2
                        LastTop = CInt(ParentA + oo.Label.Top / rt + OffsetTop - PageOffset)
                        LastLeft = ParentL + oo.Label.Left / rt + OffsetLeft
                        ObjW = CInt(oo.Label.Width / rt)
                        ObjH = CInt(oo.Label.Height / rt)


                        strText = rbo.LabelText
                        If PrintInfo.CoverPrint Then
                            strText = Space(Len(strText))
                        End If
                        blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)

                    End If


                    ' Only font and color are replaced here. The caption's alignment values stay
                    ' on the shared style, so options drawn after a caption use those alignments
                    ' too.
                    DocStyle.Font = rbo.Font
                    DocStyle.TextColor = rbo.ForeColor
                    If Not PrintInfo.CoverPrint Then
                        Select Case rbo.BorderStyle
                            Case EasyTextBox.BorderStyleEnum.None
                                '啥都不做
                            Case EasyTextBox.BorderStyleEnum.FixedSingle
                                DocStyle.Borders.AllEmpty = False
                            Case EasyTextBox.BorderStyleEnum.FixedBottomLine
                                DocStyle.Borders.Bottom.WidthPt = 1
                            Case EasyTextBox.BorderStyleEnum.Fixed3D
                        End Select
                    End If
                    ' Each option prints a filled or empty circle glyph according to its Checked
                    ' state, at its own position inside the group.
                    For i = 0 To rbo.RadioButtons.Count - 1
                        If rbo.RadioButtons(i).Checked Then
                            strText = "⊙" & rbo.RadioButtons(i).Text
                        Else
                            strText = "〇" & rbo.RadioButtons(i).Text
                        End If
                        rbt = rbo.RadioButtons(i).RadioButton
                        LastLeft = ParentL + rbt.Left / rt + OffsetLeft
                        LastTop = ParentA + rbt.Top / rt + OffsetTop - PageOffset
                        ObjW = CInt(rbt.Width / rt)
                        ObjH = CInt(rbt.Height / rt)
                        ' An option that passes the page bottom starts a new page using the usual
                        ' gap rule. LastTop is then recomputed from the new OffsetTop, and the
                        ' group's remaining options follow on that page.
                        If LastTop + ObjH > PageBodyHeight Then
                            doc.NewPageConfigure()
                            doc.NewPage()
                            LastTop = 0


                            If Not PreBlk Is Nothing Then
                                LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                                LastTop = LastTop - (PageBodyHeight - CurrentY)
                            End If
                            If LastTop < PageHeaderHeight Then

                                LastTop = PageHeaderHeight
                            End If
                            OffsetTop = LastTop - ParentA
                        End If

                        LastTop = ParentA + rbt.Top / rt + OffsetTop - PageOffset

                        blk = doc.RenderDirectText(LastLeft, LastTop, strText, ObjW, ObjH, DocStyle)
                    Next
                    Rendered = True
                    DocStyle.Dispose()
                    DocStyle = Nothing
                    Rendered = True

                ' Images and both barcode types map SizeMode onto the image alignment. Normal and
                ' AutoSize fit without stretching, StretchImage turns best fit off, CenterImage
                ' fits centered, and Zoom stretches both ways and centers. Any other mode keeps
                ' the style defaults.
                Case TypeOf oo Is EasyImage, TypeOf oo Is BarCode, TypeOf oo Is BarCode2
                    DocStyle = New C1DocStyle(doc)
                    LastTop = CInt(ParentA + OffsetTop - PageOffset)
                    LastLeft = ParentL + OffsetLeft
                    ObjW = CInt(oo.Width / rt)
                    ObjH = CInt(oo.Height / rt)
                    Select Case oo.SizeMode
                        Case PictureBoxSizeMode.Normal, PictureBoxSizeMode.AutoSize
                            DocStyle.ImageAlign.BestFit = True
                            DocStyle.ImageAlign.StretchHorz = False
                            DocStyle.ImageAlign.StretchVert = False
                        Case PictureBoxSizeMode.StretchImage : DocStyle.ImageAlign.BestFit = False
                        Case PictureBoxSizeMode.CenterImage
                            DocStyle.ImageAlign.BestFit = True
                            DocStyle.ImageAlign.StretchHorz = False
                            DocStyle.ImageAlign.StretchVert = False
                            DocStyle.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                            DocStyle.ImageAlign.AlignVert = ImageAlignVertEnum.Center
                        Case PictureBoxSizeMode.Zoom
                            DocStyle.ImageAlign.StretchHorz = True
                            DocStyle.ImageAlign.StretchVert = True
                            DocStyle.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                            DocStyle.ImageAlign.AlignVert = ImageAlignVertEnum.Center
                    End Select
                    ' Only EasyImage gets a frame, and only when its BorderStyle is not 0.
                    If TypeOf oo Is EasyImage Then
                        If oo.BorderStyle <> 0 Then
                            DocStyle.Borders.AllEmpty = False
                        End If
                    End If

                    If (LastTop + ObjH > PageBodyHeight) Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If

                    ' BarCode supplies its picture through GetImage as a bitmap. EasyImage and
                    ' BarCode2 are read through their image property.
                    If TypeOf oo Is BarCode Then
                        blk = doc.RenderDirectImage(LastLeft, LastTop, oo.GetImage(Imaging.ImageFormat.Bmp), ObjW, ObjH, DocStyle)
                    Else
                        blk = doc.RenderDirectImage(LastLeft, LastTop, oo.image, ObjW, ObjH, DocStyle)
                    End If
                    Rendered = True
                    DocStyle.Dispose()
                    DocStyle = Nothing
                Case TypeOf oo Is EasyGrid
                    ' In a re-entrant call the loop ends at the first grid, before rendering it.
                    ' Neither that grid nor the closing notes are rendered by that call.
                    If GridByEnd Then
                        Exit Sub
                    End If
                    LastTop = CInt(ParentA + OffsetTop - PageOffset)
                    LastLeft = ParentL + OffsetLeft


                    ' A grid needs more than 30 units left on the page to start there. After a
                    ' break its top is clamped to the top margin rather than to PageHeaderHeight,
                    ' and OffsetTop additionally adds PageHeaderHeight.
                    If LastTop > PageBodyHeight - 30 Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < doc.PageSettings.Margins.Top Then
                            LastTop = doc.PageSettings.Margins.Top
                        End If
                        OffsetTop = PageHeaderHeight - ParentA + LastTop
                    End If

                    ' SingleRow selects the single-row table layout. blk stays Nothing in this
                    ' branch, so the code after the Select does not change CurrentY for a grid.
                    If SingleRow Then
                        GenerateTableDoc_SingleRow(oo, LastLeft, LastTop)
                    Else
                        GenerateTableDoc(oo, LastLeft, LastTop)
                    End If
                    Rendered = True

                ' For lines, ObjW and ObjH hold the end X and end Y coordinates, not a width and
                ' height.
                Case TypeOf oo Is Line
                    LastTop = CInt(ParentA + OffsetTop - PageOffset)
                    LastLeft = ParentL + OffsetLeft

                    If LastTop + oo.Height / rt > PageBodyHeight Then
                        doc.NewPageConfigure()
                        doc.NewPage()
                        LastTop = 0


                        If Not PreBlk Is Nothing Then
                            LastTop = (ParentA - ((((PreBlk.obj.height + PreBlk.Top)) + ScrollY) / rt))
                            LastTop = LastTop - (PageBodyHeight - CurrentY)
                        End If
                        If LastTop < PageHeaderHeight Then

                            LastTop = PageHeaderHeight
                        End If
                        OffsetTop = LastTop - ParentA
                    End If

                    ' A horizontal line ends at LastLeft plus its width, on the same Y. A vertical
                    ' line ends at LastTop plus its height, on the same X.
                    If oo.LineStyle = Line.LineStyleEnum.Horizontal Then
                        ObjW = CInt(oo.Width / rt + LastLeft)
                        ObjH = LastTop
                    Else
                        ObjW = LastLeft
                        ObjH = CInt(oo.Height / rt + LastTop)
                    End If


                    ' ld carries the line's border color and width for every segment drawn below.
                    ld = New LineDef(oo.BorderColor, oo.BorderWidth)
                    ' Solid lines are drawn as one segment. Any other DashStyle is drawn as 5-unit
                    ' dashes every 10 units, and a dash that would pass the end is dropped.
                    ' Example: from X 100 to 130 this gives dashes 100-105, 110-115 and 120-125.
                    If oo.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                        blk = doc.RenderDirectLine(LastLeft, LastTop, ObjW, ObjH, ld)
                    ElseIf oo.LineStyle = Line.LineStyleEnum.Horizontal Then
                        DashX = LastLeft
                        Do While DashX + 5 <= ObjW
                            blk = doc.RenderDirectLine(DashX, ObjH, DashX + 5, ObjH, ld)
                            DashX = DashX + 10
                        Loop
                    Else
                        DashY = LastTop
                        Do While DashY + 5 <= ObjH
                            blk = doc.RenderDirectLine(LastLeft, DashY, ObjW, DashY + 5, ld)
                            DashY = DashY + 10
                        Loop
                    End If
                    ld = Nothing
                    Rendered = True
            End Select
            ' Only a branch that left a render result moves CurrentY, and it moves it to that
            ' result's bottom.
            If Not IsNothing(blk) Then
                CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
            End If

            ' The object just drawn becomes PreBlk, the reference for the next object's gap-rule
            ' repositioning and page-break placement.
            If Rendered Then
                PreBlk = obj
            End If

        Next
        ' If the last content ended below the body, the closing notes start on a new page.
        If doc.BodyAreaSize.Height - CurrentY < 0 Then
            doc.NewPageConfigure()
            doc.NewPage()
        End If
        ' An empty block of height CurrentY, minus the flow height already used, minus the page
        ' header height, moves the block flow down to CurrentY. The notes then flow below the
        ' directly drawn objects.
        doc.RenderBlockText("", doc.PrintableAreaSize.Width, CurrentY - (doc.BodyAreaSize.Height - doc.AvailableBlockFlowHeight) - doc.PageHeader.Height, Nothing)
        DocStyle = New C1DocStyle(doc)

        ' Closing notes follow the same rules as the titles, with 1mm above and no bottom spacing
        ' set. Each one updates LastBlockY and CurrentY.
        If PrintInfo.AttachNote1.Text <> "" AndAlso PrintInfo.AttachNote1.Visible Then
            DocStyle.Font = PrintInfo.AttachNote1.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote1.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.AttachNote1.Align
            DocStyle.Spacing.TopStr = "1mm"
            strText = PrintInfo.AttachNote1.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        If PrintInfo.AttachNote2.Text <> "" AndAlso PrintInfo.AttachNote2.Visible Then
            DocStyle.Font = PrintInfo.AttachNote2.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote2.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.AttachNote2.Align
            DocStyle.Spacing.TopStr = "1mm"

            strText = PrintInfo.AttachNote2.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        If PrintInfo.AttachNote3.Text <> "" AndAlso PrintInfo.AttachNote3.Visible Then
            DocStyle.Font = PrintInfo.AttachNote3.Font
            DocStyle.TextColor = IIf(PrintInfo.ColorPrint, PrintInfo.AttachNote3.Color, Color.Black)
            DocStyle.TextAlignHorz = PrintInfo.AttachNote3.Align
            DocStyle.Spacing.TopStr = "1mm"
            strText = PrintInfo.AttachNote3.Text
            strText = ExplainStr(strText)
            blk = doc.RenderBlockText(strText, DocStyle)
            LastBlockY = CInt(blk.RenderedArea.Bottom)
            CurrentY = CInt(blk.RenderedArea.Top + blk.Height)
        End If
        DocStyle.Dispose()
        DocStyle = Nothing
    End Sub

    ''' <summary>
    ''' Walks PrintObjects in order and compares entries by reference. It returns True when an
    ''' EasyGrid comes before target, and False when target is reached first (including when target
    ''' is itself the first grid) or when no grid is found.
    ''' </summary>
    Private Function GridPrecedes(ByVal target As StruObjInfo) As Boolean
        For Each o As StruObjInfo In PrintObjects
            If o.obj Is target.obj Then Return False
            If TypeOf o.obj Is EasyGrid Then Return True
        Next
        Return False
    End Function

End Module
