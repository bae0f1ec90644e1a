' Renders each collected print object onto the C1 print document at a fixed position. Screen
' coordinates are divided by rt, moved by the scroll position, then shifted by OffsetTop,
' OffsetLeft and the current PageOffset. Labels, text boxes, check boxes and radio groups are
' drawn as direct text with a style per part, images and barcodes as direct images, and lines as
' solid or dashed segments. Grids are passed to GenerateTableFixedDoc. After each object, CurrentY
' keeps the bottom of the last rendered area and oiold keeps the last object drawn, and the
' radio-group branch reads both when it moves onto a new page.
Imports System.Drawing.Printing
Imports System.Drawing
Imports system.Collections.ObjectModel
Imports System.Data.SqlClient
Imports Easy.Win.Input
Imports Microsoft.Office.Interop
Imports C1.C1PrintDocument
Imports C1.Win.Report
Imports C1.Win.C1PrintPreview
Imports System.Windows
Imports System.Drawing.Drawing2D
Partial Module ModPrint
	''' <summary>
	''' Takes no arguments and works entirely on module state: it reads doc.BodyAreaSize at once, so
	''' doc and PrintObjects must be set before the call, and it changes PageOffset, OffsetTop and
	''' CurrentY as it goes.
	''' </summary>
	Private Sub GenerateFixedDoc()
		Dim oiold As Object
		Dim tmpobj As Object
		Dim objtopM As Integer
		Dim objleftM As Integer
		Dim objtop As Integer
		Dim objleft As Integer
		Dim objheight As Integer
		Dim objwidth As Integer
		Dim dr As MeasureInfo
		Dim objtext As String
		Dim style As C1DocStyle
		Dim forecolor As Color
		Dim i As Integer
		Dim validobj As Boolean
		Dim oi As StruObjInfo
		Dim rb As Input.EasyRadioButton
		Dim Radio As RadioButton
		Dim dashX As Integer
		Dim dashY As Integer
		' pageheight is the usable body height converted to Integer; each object's bottom is
		' tested against it before drawing.
		Dim pagebound As SizeF = doc.BodyAreaSize
		Dim pageheight As Integer = pagebound.Height
		' PageOffset restarts at zero so first-page positions are used as they are; a page break
		' sets it to CurrentPage times PageH.
		PageOffset = 0
		With doc
			For Each oi In PrintObjects
				'Sort it by page.
				tmpobj = oi.obj
				validobj = False
				dr = Nothing
				' These are the object's unshifted document origin, for example Top 40, ScrollY 60
				' and rt 2 give 50; child parts such as labels and inner boxes are placed relative
				' to them.
				objtopM = (oi.Top + ScrollY) / rt
				objleftM = (oi.Left + ScrollX) / rt
				objtext = ""
				' Select Case True runs the first branch whose TypeOf test holds, so branch order
				' decides the handling of any type that matches more than one test.
				Select Case True
					Case TypeOf tmpobj Is Input.EasyLabel
						style = New C1DocStyle(doc)
						style.Font = tmpobj.Font
						style.TextColor = If(tmpobj.ForeColor, forecolor)
						' An ARGB of -1 is opaque white, so a white background is not painted.
						If tmpobj.BackColor.ToArgb <> -1 Then style.BackColor = If(tmpobj.BackColor, forecolor)
						style.TextAlignHorz = GetLblAlignHorz(tmpobj.TextAlign)
						style.TextAlignVert = GetLblAlignVert(tmpobj.TextAlign)
						' Val turns non-numeric text into 0, so the angle defaults to none; line
						' spacing is only set when DB_Visible is above 1.
						style.TextAngle = Val(tmpobj.DB_NavigateUrl)
						If tmpobj.DB_Visible > 1 Then style.LineSpacing = tmpobj.DB_Visible
						objtop = objtopM
						objleft = objleftM
						objheight = tmpobj.Height / rt
						objwidth = tmpobj.Width / rt
						' With PageH 1000 on page 1, an object at 1050 starts page 2 and
						' PageOffset becomes 1000, so it is drawn at 50 plus OffsetTop.
						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft
						' An object whose bottom passes the body height is skipped, not split;
						' validobj stays False and dr stays Nothing, so neither oiold nor CurrentY
						' moves.
						If objtop + objheight < pageheight Then
							objtext = tmpobj.Text
							' CoverPrint swaps the text for the same number of spaces, keeping the
							' layout but printing no characters.
							If PrintInfo.CoverPrint Then objtext = Space(Len(objtext))
							dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
							validobj = True
						End If
						style.Dispose()
						style = Nothing
					Case TypeOf tmpobj Is Input.EasyTextBox
						style = New C1DocStyle(doc)
						objtop = objtopM
						objheight = tmpobj.Height / rt
						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft
						If objtop + objheight < pageheight Then
							' The label part uses the child Label's offsets inside the control,
							' shifted the same way as the control itself.
							If tmpobj.ShowLabel Then
								style.Font = tmpobj.LabelFont
								style.TextColor = If(tmpobj.LabelForeColor, forecolor)
								style.TextAlignHorz = AlignHorzEnum.Left
								style.TextAlignVert = AlignVertEnum.Bottom
								objtop = objtopM + tmpobj.Label.Top / rt
								objleft = objleftM + tmpobj.Label.Left / rt
								objwidth = tmpobj.Label.Width / rt
								objheight = tmpobj.Label.Height / rt
								objtop = objtop + OffsetTop - PageOffset
								objleft = objleft + OffsetLeft

								objtext = tmpobj.LabelText
								If PrintInfo.CoverPrint Then objtext = Space(Len(objtext))
								dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
							End If
							' A fresh style for the text part stops the label's font and alignment
							' from carrying over.
							style.Dispose()
							style = New C1DocStyle(doc)
							style.Font = tmpobj.Font
							style.TextColor = If(tmpobj.ForeColor, forecolor)
							style.TextAlignHorz = tmpobj.TextAlign
							style.TextAngle = tmpobj.DB_FilterIndex
							style.LineSpacing = tmpobj.DB_DefaultValue
							' Under CoverPrint no border is drawn; FixedSingle turns on all four
							' borders and Fixed3D draws only a 1-point bottom edge.
							If Not PrintInfo.CoverPrint Then
								Select Case tmpobj.BorderStyle
									Case EasyTextBox.BorderStyleEnum.None
									Case EasyTextBox.BorderStyleEnum.FixedSingle
										style.Borders.AllEmpty = False
									Case EasyTextBox.BorderStyleEnum.Fixed3D
										style.Borders.Bottom.WidthPt = 1
									Case EasyTextBox.BorderStyleEnum.FixedSingle
								End Select
							End If
							objtop = objtopM + tmpobj.TextBox.Top / rt
							objleft = objleftM + tmpobj.TextBox.Left / rt
							objtop = objtop + OffsetTop - PageOffset
							objleft = objleft + OffsetLeft
							objwidth = tmpobj.TextBox.Width / rt
							objheight = tmpobj.TextBox.Height / rt
							' When ExistsMicro finds something in DB_Expression, the printed text
							' is that expression expanded by ExplainStr, not the box's current
							' text.
							If ExistsMicro(tmpobj.DB_Expression) Then
								objtext = tmpobj.DB_Expression
								objtext = ExplainStr(objtext)
							Else
								objtext = tmpobj.text
							End If
							' ExplainSpecFormat receives the style and text just before rendering,
							' so any formatting it applies is what gets drawn.
							ExplainSpecFormat(tmpobj, style, objtext)
							dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
							validobj = True
						End If
						style.Dispose()
						style = Nothing
					Case TypeOf tmpobj Is Input.EasyCheckBox
						objtop = objtopM
						objleft = objleftM
						objheight = tmpobj.height / rt
						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft
						If objtop + objheight < pageheight Then
							If tmpobj.ShowLabel Then
								style = New C1DocStyle(doc)
								style.Font = tmpobj.LabelFont
								style.TextColor = If(tmpobj.LabelForeColor, forecolor)
								style.TextAlignHorz = AlignHorzEnum.Left
								style.TextAlignVert = AlignVertEnum.Bottom
								objtop = objtopM + tmpobj.Label.Top / rt
								objleft = objleftM + tmpobj.Label.Left / rt
								objwidth = tmpobj.Label.Width / rt
								objheight = tmpobj.Label.Height / rt
								objtop = objtop + OffsetTop - PageOffset
								objleft = objleft + OffsetLeft
								objtext = tmpobj.LabelText
								If PrintInfo.CoverPrint Then objtext = Space(Len(objtext))
								dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
								style.Dispose()
								style = Nothing
							End If

							objtop = objtopM + tmpobj.CheckBox.Top / rt
							objleft = objleftM + tmpobj.CheckBox.Left / rt
							objtop = objtop + OffsetTop - PageOffset
							objleft = objleft + OffsetLeft
							objwidth = tmpobj.CheckBox.Width / rt
							objheight = tmpobj.CheckBox.Height / rt

							style = New C1DocStyle(doc)
							style.Font = tmpobj.Font
							style.TextAlignHorz = tmpobj.TextAlign
							style.TextColor = If(tmpobj.ForeColor, forecolor)
							If Not PrintInfo.CoverPrint Then
								Select Case tmpobj.BorderStyle
									Case EasyTextBox.BorderStyleEnum.None
									Case EasyTextBox.BorderStyleEnum.FixedSingle
										style.Borders.AllEmpty = False
									Case EasyTextBox.BorderStyleEnum.Fixed3D
										style.Borders.Bottom.WidthPt = 1
										' The Fixed3D case adds 2 to the height so the bottom
										' border has room under the text.
										objheight = objheight + 2
									Case EasyTextBox.BorderStyleEnum.FixedSingle
								End Select
							End If
							' The empty box glyph leads the caption, and when Value is 1 a check
							' glyph is drawn into the same rectangle with the same style.
							objtext = "□" & tmpobj.Text
							dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
							If tmpobj.Value = 1 Then .RenderDirectText(objleft, objtop, "√", objwidth, objheight, style)
							style.Dispose()
							style = Nothing
							validobj = True
						End If
					' Radio groups page differently: the shifted top is compared with pageheight,
					' and on overflow OffsetTop is recomputed so later objects keep their spacing
					' on the new page.
					Case TypeOf tmpobj Is Input.EasyRadioButton
						rb = tmpobj
						style = New C1DocStyle(doc)
						objtop = objtopM + OffsetTop - PageOffset
						objheight = rb.Height
						If objtop > pageheight Then
							.NewPageConfigure()
							.NewPage()
							objtop = 0
							If oiold IsNot Nothing Then
								' The new top is the gap below oiold's bottom minus the space left
								' on the old page; for example objtopM 900, oiold bottom 880,
								' pageheight 1000 and CurrentY 990 give 20 minus 10, which is 10.
								objtop = objtopM - (oiold.obj.height + oiold.Top + ScrollY) / rt
								objtop = objtop - (pageheight - CurrentY)
							End If
							' The top is then raised to PageHeaderHeight if lower, and OffsetTop
							' is set so objtopM plus OffsetTop minus PageOffset equals that top.
							If objtop < PageHeaderHeight Then objtop = PageHeaderHeight
							OffsetTop = objtop - objtopM + PageOffset
						End If
						' Width and height are cleared so a group without a label keeps no earlier
						' label size.
						objwidth = 0
						objheight = 0
						If rb.ShowLabel Then
							style.Font = rb.LabelFont
							style.TextColor = rb.LabelForeColor
							style.TextAlignHorz = AlignHorzEnum.Left
							style.TextAlignVert = AlignVertEnum.Bottom
							objtop = objtopM + tmpobj.Label.Top / rt
							objleft = objleftM + tmpobj.Label.Left / rt
							objwidth = tmpobj.Label.Width / rt
							objheight = tmpobj.Label.Height / rt
							objtop = objtop + OffsetTop - PageOffset
							objleft = objleft + OffsetLeft
							objtext = rb.LabelText
							If PrintInfo.CoverPrint Then objtext = Space(Len(objtext))
							dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
						End If
						style.Font = rb.Font
						style.TextColor = rb.ForeColor
						If Not PrintInfo.CoverPrint Then
							Select Case rb.BorderStyle
								Case EasyRadioButton.BorderStyleEnum.None
								Case EasyRadioButton.BorderStyleEnum.FixedSingle
									style.Borders.AllEmpty = False
								Case EasyRadioButton.BorderStyleEnum.Fixed3D
									style.Borders.Bottom.WidthPt = 1
								Case EasyRadioButton.BorderStyleEnum.FixedSingle
							End Select
						End If
						' Each option gets a filled or empty circle glyph and its own overflow
						' check, so one group may span two pages.
						For i = 0 To rb.RadioButtons.Count - 1
							If rb.RadioButtons(i).Checked Then
								objtext = "⊙" + rb.RadioButtons(i).Text
							Else
								objtext = "〇" + rb.RadioButtons(i).Text
							End If
							Radio = rb.RadioButtons(i).RadioButton
							objleft = objleftM + Radio.Left / rt + OffsetLeft
							objtop = objtopM + Radio.Top / rt + OffsetTop - PageOffset
							objwidth = Radio.Width / rt
							objheight = Radio.Height / rt
							If objtop + objheight > pageheight Then
								.NewPageConfigure()
								.NewPage()
								objtop = 0
								If oiold IsNot Nothing Then
									objtop = objtopM - (oiold.obj.height + oiold.Top + ScrollY) / rt
									objtop = objtop - (pageheight - CurrentY)
								End If
								If objtop < PageHeaderHeight Then objtop = PageHeaderHeight
								OffsetTop = objtop - objtopM + PageOffset
							End If
							' The top is recomputed because a page break just above may have
							' changed OffsetTop.
							objtop = objtopM + Radio.Top / rt + OffsetTop - PageOffset
							dr = .RenderDirectText(objleft, objtop, objtext, objwidth, objheight, style)
						Next
						validobj = True
						style.Dispose()
						style = Nothing
						validobj = True
					' SizeMode maps to C1 image alignment: Normal and CenterImage fit without
					' stretching, StretchImage turns off best fit, and Zoom stretches and centres.
					Case TypeOf tmpobj Is Input.EasyImage, TypeOf tmpobj Is Input.BarCode, TypeOf tmpobj Is Input.BarCode2
						style = New C1DocStyle(doc)
						objtop = objtopM
						objleft = objleftM
						objwidth = tmpobj.Width / rt
						objheight = tmpobj.Height / rt
						Select Case tmpobj.SizeMode
							Case PictureBoxSizeMode.Normal
								style.ImageAlign.BestFit = True
								style.ImageAlign.StretchHorz = False
								style.ImageAlign.StretchVert = False
							Case PictureBoxSizeMode.StretchImage
								style.ImageAlign.BestFit = False
							Case PictureBoxSizeMode.CenterImage
								style.ImageAlign.BestFit = True
								style.ImageAlign.StretchHorz = False
								style.ImageAlign.StretchVert = False
								style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
								style.ImageAlign.AlignVert = ImageAlignVertEnum.Center
							Case PictureBoxSizeMode.Zoom
								style.ImageAlign.StretchHorz = True
								style.ImageAlign.StretchVert = True
								style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
								style.ImageAlign.AlignVert = ImageAlignVertEnum.Center
							Case Else
						End Select
						' Only EasyImage gets a border, and only when its BorderStyle is non-zero.
						If TypeOf tmpobj Is Input.EasyImage AndAlso tmpobj.BorderStyle <> 0 Then style.Borders.AllEmpty = False

						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft

						If objtop + objheight < pageheight Then
							' BarCode is drawn from a bitmap made by GetImage; the other types
							' pass their image property.
							If TypeOf tmpobj Is Input.BarCode Then
								dr = .RenderDirectImage(objleft, objtop, tmpobj.GetImage(Drawing.Imaging.ImageFormat.Bmp), objwidth, objheight, style)
							Else
								dr = .RenderDirectImage(objleft, objtop, tmpobj.image, objwidth, objheight, style)
							End If
							validobj = True
						End If
						style.Dispose()
						style = Nothing
					Case TypeOf tmpobj Is Input.Line
						objtop = objtopM
						objleft = objleftM
						objwidth = tmpobj.Width / rt
						objheight = tmpobj.Height / rt
						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft
						If objtop + objheight < pageheight Then
							' RenderDirectLine takes two end points, so objwidth and objheight
							' become the end point: a horizontal line ends at left plus width on
							' the same y, a vertical one at top plus height on the same x.
							If tmpobj.LineStyle = Input.Line.LineStyleEnum.Horizontal Then
								objwidth = tmpobj.Width / rt + objleft
								objheight = objtop
							Else
								objwidth = objleft
								objheight = tmpobj.Height / rt + objtop
							End If
							Dim ld As New LineDef(If(tmpobj.BorderColor, forecolor), tmpobj.BorderWidth)
							If tmpobj.DashStyle = Drawing2D.DashStyle.Solid Then
								dr = doc.RenderDirectLine(objleft, objtop, objwidth, objheight, ld)
							ElseIf tmpobj.LineStyle = Input.Line.LineStyleEnum.Horizontal Then
								dashX = objleft
								Do While dashX + 5 <= objwidth
									dr = doc.RenderDirectLine(dashX, objheight, dashX + 5, objheight, ld)
									dashX = dashX + 10
								Loop
							Else
								dashY = objtop
								Do While dashY + 5 <= objheight
									dr = doc.RenderDirectLine(objleft, dashY, objwidth, dashY + 5, ld)
									dashY = dashY + 10
								Loop
							End If
							ld = Nothing
							validobj = True
						End If
					Case TypeOf tmpobj Is EasyGrid
						objtop = objtopM
						objleft = objleftM
						objheight = tmpobj.height / rt
						If objtop >= PageH * .CurrentPage Then
							PageOffset = .CurrentPage * PageH
							.NewPageConfigure()
							.NewPage()
						End If
						objtop = objtop + OffsetTop - PageOffset
						objleft = objleft + OffsetLeft
						' A grid needs only 30 units below its top; its full height is not checked
						' here, and its placement is left to GenerateTableFixedDoc.
						If objtop < pageheight - 30 Then
							GenerateTableFixedDoc(tmpobj, objleft, objtop)
							validobj = True
						End If
				End Select
				' dr is cleared at the start of each pass, so only objects that rendered move
				' CurrentY; a grid never sets dr, and for radio groups and dashed lines the last
				' piece drawn counts.
				If Not IsNothing(dr) Then CurrentY = dr.RenderedArea.Top + dr.Height
				' oiold moves only to objects that were drawn, which is the reference the
				' radio-group page break measures from.
				If validobj Then oiold = oi
			Next
		End With
	End Sub

End Module
