' Builds a C1PrintDocument from a stored print template and a data window, then either previews it
' or prints it. Both entry points follow the same order: an optional about dialog, a printer
' check, then the shared PrintID, PrintTypeID and ID fields are set. Next they load page size,
' margins, header and footer from t_pnt_form and overlay the local "默认方案" scheme. Finally they
' collect print objects and call GenerateDocument. The steps pass data through module state (doc,
' PrintInfo, PrintObjects, FormatedDataWindow), so settings must be loaded before GetPrintObjects
' and GenerateDocument run. PrintFormated also supports printer lists and batched pieces, and
' raises the after-print event.
Imports C1.C1PrintDocument
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports System.Drawing.Printing
Imports Easy.Win.EasyPrint.frmPrint
Imports Microsoft.Office
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Module ModPrint

	''' <summary>
	''' 预览单据
	''' </summary>
	''' <param name="ClassID">单据类型</param>
	''' <param name="ParentID">单据关联标识</param>
	''' <param name="FormatID">格式标识</param>
	''' <param name="AttachPrintID">单据附加说明标识</param>
	''' <param name="FormatedDataWindow">要打印的数据窗体对象</param>
	''' <returns>仅供内部预览调用传回是否有打印动作</returns>
	''' <remarks></remarks>
	Public Function PreviewFormated(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal AttachPrintID As String, ByVal FormatedDataWindow As Object) As Boolean
		PreviewFormated = False
		' When no client serial is set and CheckEnabled returns zero or more, the about dialog is
		' shown modally before any preview work starts.
		If EasyUser.ClientSN = "" Then
			If EasyUser.CheckEnabled() >= 0 Then
				Dim dlg As New FrmAbout()
				dlg.ShowDialog()
				dlg.Dispose()
				dlg = Nothing
			End If
		End If
		' Cleared on every call so a printer target chosen in an earlier job does not carry over.
		PrinterNameSendTo = ""
		If PrinterSettings.InstalledPrinters.Count = 0 Then
			'没有打印机或者可用的打印机
			MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
			Exit Function
		End If
		' The splash is shown and repainted at once because the template loading and document
		' generation below run on the UI thread.
		Dim Splash As New frmSplash
		Splash.Show()
		Splash.Refresh()
		' The hyphen before AttachPrintID is added only when it is non-empty: ClassID 2, "A",
		' "F1", "" gives "MiriBex-2-A-F1", and attach "X" gives "MiriBex-2-A-F1-X".
		PrintID = "MiriBex-" & CInt(ClassID) & "-" & ParentID & "-" & FormatID & IIf(AttachPrintID = "", "", "-") & AttachPrintID
		' Maps the template class to the matching template type stored in the shared PrintTypeID.
		' Any class without its own case maps to Other.
		Select Case ClassID
			Case PrintTemplateClassEnum.Basic
				PrintTypeID = PrintTemplateTypeEnum.BasicFormat
			Case PrintTemplateClassEnum.Bill
				PrintTypeID = PrintTemplateTypeEnum.BillFormat
			Case PrintTemplateClassEnum.Report
				PrintTypeID = PrintTemplateTypeEnum.ReportFormat
			Case Else
				PrintTypeID = PrintTemplateTypeEnum.Other
		End Select
		ModPrint.ParentID = ParentID
		ModPrint.FormatID = FormatID
		ModPrint.AttachPrintID = AttachPrintID

		Dim MarginLeft As Integer
		Dim MarginTop As Integer
		Dim MarginRight As Integer
		Dim MarginBottom As Integer

		doc = New C1PrintDocument()
		PrintInfo = New PrintInfo(NotSelectPrinters)

		' Accepts either the DataWindow itself or a child control whose Parent is a DataWindow.
		' For any other object the shared FormatedDataWindow keeps its previous value.
		If TypeOf FormatedDataWindow Is DataWindow Then
			ModPrint.FormatedDataWindow = FormatedDataWindow
		ElseIf TypeOf FormatedDataWindow.Parent Is DataWindow Then
			ModPrint.FormatedDataWindow = FormatedDataWindow.Parent
		End If

		Dim dr As DataRow
		Try
			' A null or zero page width becomes 190 and a null or zero height becomes 210, and a
			' null FFixPrint becomes 0. For the Other class the FParentID filter is dropped.
			' Single quotes are doubled, so a ParentID of A'B is sent as 'A''B'.
			dr = CnnMain.GetSingleRow("Select FFormatName,FPageName,FPageWidth=case isnull(FPageWidth,0) when 0 then 190 else FPageWidth end, FPageHeight=case isnull(FPageHeight,0) when 0 then 210 else FPageHeight end,FFixPrint=isnull(FFixPrint,0),FMarginLeft,FMarginTop,FMarginRight,FMarginBottom,FPageDirection,FPageHeaderText,FPageHeaderAlign,FPageHeaderFont,FPageFooterText,FPageFooterAlign,FPageFooterFont from t_pnt_form Where FClass=" & CInt(ClassID) & IIf(ClassID = PrintTemplateClassEnum.Other, "", " And FParentID='" & Replace(ParentID, "'", "''") & "'") & " And FFormatID='" & Replace(FormatID, "'", "''") & "'")
			doc.DocumentName = dr.Item("FFormatName")
			PrintInfo.DocumentName = dr.Item("FFormatName")
			Dim conv As New Unit
			' Each size is converted from centimetres to twips and divided by rt, and the margins
			' are truncated to Integer on assignment.
			PageH = conv.ConvertUnit(dr.Item("FPageHeight"), UnitTypeEnum.cm, UnitTypeEnum.twip) / rt
			MarginLeft = conv.ConvertUnit(dr.Item("FMarginLeft"), UnitTypeEnum.cm, UnitTypeEnum.twip) / rt
			MarginTop = conv.ConvertUnit(dr.Item("FMarginTop"), UnitTypeEnum.cm, UnitTypeEnum.twip) / rt
			MarginRight = conv.ConvertUnit(dr.Item("FMarginRight"), UnitTypeEnum.cm, UnitTypeEnum.twip) / rt
			MarginBottom = conv.ConvertUnit(dr.Item("FMarginBottom"), UnitTypeEnum.cm, UnitTypeEnum.twip) / rt
			conv = Nothing
			Dim FontCnv As New FontConverter
			' Header text passes through SetDataText with the data window, so its contents can
			' depend on the current data. A null text becomes "" and a null alignment becomes
			' Center.
			PrintInfo.PageHeaderFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageHeaderText"), "", "", False))
			PrintInfo.PageHeaderFixed.Align = EasyFC.IsNull(dr.Item("FPageHeaderAlign"), AlignHorzEnum.Center, "", False)
			If Not IsDBNull(dr.Item("FPageHeaderFont")) Then
				PrintInfo.PageHeaderFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageHeaderFont"))
			End If
			PrintInfo.PageFooterFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageFooterText"), "", "", False))
			PrintInfo.PageFooterFixed.Align = EasyFC.IsNull(dr.Item("FPageFooterAlign"), AlignHorzEnum.Center, "", False)
			If Not IsDBNull(dr.Item("FPageFooterFont")) Then
				PrintInfo.PageFooterFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageFooterFont"))
			End If
			FontCnv = Nothing

			' The page name is matched against the printer's paper sizes. The same paper, margins
			' and orientation are written both to the printer's default page settings and to the
			' document's own page settings.
			doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize = doc.PageSettings.PrinterSettings.PaperSizes(GetPaperSizeIndex(doc.PageSettings.PrinterSettings.PaperSizes, dr.Item("FPageName"), ""))
			doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Left = MarginLeft
			doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Top = MarginTop
			doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Right = MarginRight
			doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Bottom = MarginBottom
			doc.PageSettings.PrinterSettings.DefaultPageSettings.Landscape = (dr.Item("FPageDirection") = "横向") '设置默认页面方向为横向

			doc.PageSettings.PaperSize = doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize
			doc.PageSettings.Margins.Left = MarginLeft
			doc.PageSettings.Margins.Top = MarginTop
			doc.PageSettings.Margins.Right = MarginRight
			doc.PageSettings.Margins.Bottom = MarginBottom
			doc.PageSettings.Landscape = (dr.Item("FPageDirection") = "横向") '设置默认页面方向为横向

			' A fixed-position template forces SingleRow off.
			PrintInfo.FixedPrint = dr.Item("FFixPrint")
			If PrintInfo.FixedPrint Then SingleRow = False
		Catch ex As Exception
		End Try
		dr = Nothing

		' Overlays the locally saved "默认方案" scheme onto the template values just loaded. If no
		' local config connection is available, all six reads are skipped, but the connection is
		' still disposed.
		Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
		If EasyUser.GetLocalConfigConnection(cnn) Then
			ReadProjSetting(doc, cnn, "默认方案", "", "")
			ReadPrintOption(cnn, "默认方案")
			ReadItemInfo(cnn, "默认方案")
			ReadGridInfo(cnn, "默认方案")
			ReadGridColInfo(cnn, "默认方案")
			ReadPrinterList(cnn, "默认方案")
		End If
		cnn.Dispose()
		cnn = Nothing

		' PrintContainer must be set before GetPrintObjects, which collects the objects that
		' GenerateDocument lays out with the margins computed above.
		PrintContainer = FormatedDataWindow
		GetPrintObjects(True)

		'生成C1报表对象
		GenerateDocument(PrintObjects, MarginLeft, MarginTop, MarginRight, MarginBottom)

		Dim frm As New frmPreview
		frm.C1PrintPreview1.Document = doc
		Splash.Close()
		Splash.Dispose()
		Splash = Nothing
		' Print is reset just before the modal preview, so the function returns False unless Print
		' is set to True while the dialog is open.
		Print = False
		frm.ShowDialog()
		PreviewFormated = Print
		frm.Dispose()
		frm = Nothing

		' Shared print resources are released only after the preview form has closed.
		ResouceDispose()
	End Function

	''' <summary>
	''' 按照模板打印单据
	''' </summary>
	''' <param name="ClassID">单据类型</param>
	''' <param name="ParentID">单据关联标识</param>
	''' <param name="FormatID">格式标识</param>
	''' <param name="AttachPrintID">单据附加说明标识</param>
	''' <param name="FormatedDataWindow">要打印的数据窗体对象</param>
	''' <param name="ShowPrinterSettingsDialog">可选，是否显示打印机设置窗体，缺省为真</param>
	''' <param name="ShowProgress">可选，是否显示生成进度，缺省为真</param>
	''' <returns>成功返回真，失败返回假，在控制台应用程序下调用可选的显示窗体参数缺省为假</returns>
	''' <remarks></remarks>
	Public Function PrintFormated(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal AttachPrintID As String, ByVal FormatedDataWindow As Object, Optional ByVal ShowPrinterSettingsDialog As Boolean = True, Optional ByVal ShowProgress As Boolean = True) As Boolean
		Dim cnn As EasyDBConnection = Nothing
		' The about-dialog check runs only when progress is shown, so unattended calls with
		' ShowProgress False never block on a dialog.
		If ShowProgress AndAlso EasyUser.ClientSN = "" Then
			If EasyUser.CheckEnabled() >= 0 Then
				Dim dlg As New FrmAbout()
				dlg.ShowDialog()
				dlg.Dispose()
				dlg = Nothing
			End If
		End If
		PrinterNameSendTo = ""

		' Splash is assigned only when ShowProgress is True. Every later use is guarded by the
		' same flag.
		Dim Splash As frmSplash
		If ShowProgress Then
			Splash = New frmSplash
			Splash.Show()
			Splash.Refresh()
		End If

		If TypeOf FormatedDataWindow Is DataWindow Then
			ModPrint.FormatedDataWindow = FormatedDataWindow
		ElseIf TypeOf FormatedDataWindow.Parent Is DataWindow Then
			ModPrint.FormatedDataWindow = FormatedDataWindow.Parent
		End If
		' In batch mode only the first piece does the full setup. Later pieces reuse the document,
		' settings and print objects kept in module state from that first call.
		If Not BatchPrint OrElse BatchPrintFirstPCS Then
			If PrinterSettings.InstalledPrinters.Count = 0 Then
				If ShowProgress Then
					Splash.Close()
					Splash.Dispose()
					Splash = Nothing
				End If

				'没有打印机或者可用的打印机
				MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "当前没有可用的打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
				' Returns False, the function's default value, without printing.
				Exit Function
			End If
			PrintID = "MiriBex-" & CInt(ClassID) & "-" & ParentID & "-" & FormatID & IIf(AttachPrintID = "", "", "-") & AttachPrintID
			Select Case ClassID
				Case PrintTemplateClassEnum.Basic
					PrintTypeID = PrintTemplateTypeEnum.BasicFormat
				Case PrintTemplateClassEnum.Bill
					PrintTypeID = PrintTemplateTypeEnum.BillFormat
				Case PrintTemplateClassEnum.Report
					PrintTypeID = PrintTemplateTypeEnum.ReportFormat
				Case Else
					PrintTypeID = PrintTemplateTypeEnum.Other
			End Select
			ModPrint.ParentID = ParentID
			ModPrint.FormatID = FormatID
			ModPrint.AttachPrintID = AttachPrintID

			doc = New C1PrintDocument()
			PrintInfo = New PrintInfo(NotSelectPrinters)

			Dim dr As DataRow
			Try
				dr = CnnMain.GetSingleRow("Select FFormatName,FPageName,FPageWidth=case isnull(FPageWidth,0) when 0 then 190 else FPageWidth end, FPageHeight=case isnull(FPageHeight,0) when 0 then 210 else FPageHeight end,FFixPrint=isnull(FFixPrint,0),FMarginLeft,FMarginTop,FMarginRight,FMarginBottom,FPageDirection,FPageHeaderText,FPageHeaderAlign,FPageHeaderFont,FPageFooterText,FPageFooterAlign,FPageFooterFont from t_pnt_form Where FClass=" & CInt(ClassID) & IIf(ClassID = PrintTemplateClassEnum.Other, "", " And FParentID='" & Replace(ParentID, "'", "''") & "'") & " And FFormatID='" & Replace(FormatID, "'", "''") & "'")
				doc.DocumentName = dr.Item("FFormatName")
				PrintInfo.DocumentName = dr.Item("FFormatName")
				Dim conv As New Unit
				' Unlike the preview path, the twip values here are not divided by rt.
				PageH = conv.ConvertUnit(dr.Item("FPageHeight"), UnitTypeEnum.cm, UnitTypeEnum.twip)
				MarginLeft = conv.ConvertUnit(dr.Item("FMarginLeft"), UnitTypeEnum.cm, UnitTypeEnum.twip)
				MarginTop = conv.ConvertUnit(dr.Item("FMarginTop"), UnitTypeEnum.cm, UnitTypeEnum.twip)
				MarginRight = conv.ConvertUnit(dr.Item("FMarginRight"), UnitTypeEnum.cm, UnitTypeEnum.twip)
				MarginBottom = conv.ConvertUnit(dr.Item("FMarginBottom"), UnitTypeEnum.cm, UnitTypeEnum.twip)
				conv = Nothing
				Dim FontCnv As New FontConverter
				PrintInfo.PageHeaderFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageHeaderText"), "", "", False))
				PrintInfo.PageHeaderFixed.Align = EasyFC.IsNull(dr.Item("FPageHeaderAlign"), AlignHorzEnum.Center, "", False)
				If Not IsDBNull(dr.Item("FPageHeaderFont")) Then
					PrintInfo.PageHeaderFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageHeaderFont"))
				End If
				PrintInfo.PageFooterFixed.Text = SetDataText(ModPrint.FormatedDataWindow, EasyFC.IsNull(dr.Item("FPageFooterText"), "", "", False))
				PrintInfo.PageFooterFixed.Align = EasyFC.IsNull(dr.Item("FPageFooterAlign"), AlignHorzEnum.Center, "", False)
				If Not IsDBNull(dr.Item("FPageFooterFont")) Then
					PrintInfo.PageFooterFixed.Font = FontCnv.ConvertFromString(dr.Item("FPageFooterFont"))
				End If
				FontCnv = Nothing

				doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize = doc.PageSettings.PrinterSettings.PaperSizes(GetPaperSizeIndex(doc.PageSettings.PrinterSettings.PaperSizes, dr.Item("FPageName"), ""))
				doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Left = MarginLeft
				doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Top = MarginTop
				doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Right = MarginRight
				doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Bottom = MarginBottom
				doc.PageSettings.PrinterSettings.DefaultPageSettings.Landscape = (dr.Item("FPageDirection") = "横向") '设置默认页面方向为横向
				' The configured copy count is applied to the printer settings before any dialog
				' is shown.
				doc.PageSettings.PrinterSettings.Copies = PrintCopies

				doc.PageSettings.PaperSize = doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize
				doc.PageSettings.Margins.Left = MarginLeft
				doc.PageSettings.Margins.Top = MarginTop
				doc.PageSettings.Margins.Right = MarginRight
				doc.PageSettings.Margins.Bottom = MarginBottom
				doc.PageSettings.Landscape = (dr.Item("FPageDirection") = "横向") '设置默认页面方向为横向

				PrintInfo.FixedPrint = dr.Item("FFixPrint")
				If PrintInfo.FixedPrint Then SingleRow = False
			Catch ex As Exception
				If ShowProgress Then
					Splash.Hide()
					MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
				End If
			End Try
			dr = Nothing

			cnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
			If EasyUser.GetLocalConfigConnection(cnn) Then
				ReadProjSetting(doc, cnn, "默认方案", "", "")
				ReadPrintOption(cnn, "默认方案")
				ReadItemInfo(cnn, "默认方案")
				ReadGridInfo(cnn, "默认方案")
				ReadGridColInfo(cnn, "默认方案")
				ReadPrinterList(cnn, "默认方案")
			End If
			cnn.Dispose()
			cnn = Nothing

			PrintContainer = FormatedDataWindow
			GetPrintObjects(True)

			' The print dialog is created once and kept in the shared field. AllowSelection and
			' AllowSomePages are set only at creation, and later calls reuse the same dialog.
			If PrinterSettingsDlg Is Nothing Then
				PrinterSettingsDlg = New PrintDialog
				PrinterSettingsDlg.AllowSomePages = True '没有这东东，只能打印全部页
				PrinterSettingsDlg.AllowSelection = True

			End If
			' The dialog is offered only when the caller allows it and output is redirected. It is
			' also skipped if list printing is on and the printer list is non-empty, since those
			' pieces go to the listed printers.
			If ShowPrinterSettingsDialog AndAlso PrintInfo.Redirect And (Not PrintInfo.isListPrint Or PrinterList.Count = 0) Then
				If ShowProgress Then
					Splash.Hide()
				End If
				PrinterSettingsDlg.PrinterSettings = doc.PageSettings.PrinterSettings
				PrinterSettingsDlg.PrinterSettings.Copies = PrintCopies
				' Cancelling releases resources, closes the splash and returns False before
				' anything is generated or printed.
				If PrinterSettingsDlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
					ResouceDispose()
					If ShowProgress Then
						Splash.Close()
						Splash.Dispose()
						Splash = Nothing
					End If
					Exit Function
				End If
			End If
			' Resets the batch piece counter at the start of each batch, and on every call when
			' batching is off.
			BatchPCS_g = 0
		End If
		Dim blnPrintSuccess As Boolean = False
		' Three routes: redirected printing through the chosen printer, printing once per listed
		' printer, or printing directly to the current printer settings.
		If PrintInfo.Redirect And (Not PrintInfo.isListPrint Or PrinterList.Count = 0) Then
			If ShowProgress Then
				Splash.Show()
				Splash.Refresh()
			End If
			If Not BatchPrint OrElse BatchPrintFirstPCS Then
				ReadProjSetting(doc, cnn, "默认方案", "", "None")

				'生成C1报表对象
				GenerateDocument(PrintObjects, MarginLeft, MarginTop, MarginRight, MarginBottom)

				If ShowProgress Then
					Splash.Hide()
				End If
				If ShowPrinterSettingsDialog Then
					' When the dialog was shown, the user's printer choice replaces the document's
					' printer settings. Otherwise only the copy count is reapplied.
					doc.PageSettings.PrinterSettings = PrinterSettingsDlg.PrinterSettings
				Else
					doc.PageSettings.PrinterSettings.Copies = PrintCopies
				End If
			End If
			If Not BatchPrint Then
				doc.Print(ShowProgress)
			Else
				' Batch pieces are only counted until the count reaches BatchPCS. For example,
				' with BatchPCS 3, calls one and two only count, and call three ends the document,
				' prints it and resets the counter.
				BatchPCS_g += 1
				If BatchPCS_g = BatchPCS Then
					doc.EndDoc()
					doc.Print(ShowProgress)
					BatchPCS_g = 0
				End If
			End If
			blnPrintSuccess = True

		ElseIf PrintInfo.isListPrint And PrinterList.Count > 0 Then

			With doc
				' PrinterList is indexed from 1. Each listed printer gets its own freshly
				' generated document on the first or only piece.
				For i As Integer = 1 To PrinterList.Count
					If ShowProgress Then
						Splash.Show()
						Splash.Refresh()
					End If
					' A failure on one printer is reported only when progress is shown, and the
					' loop then moves on to the next printer. Success is True if at least one
					' printer succeeded.
					Try
						If Not BatchPrint OrElse BatchPrintFirstPCS Then
							.PageSettings.PrinterSettings.PrinterName = PrinterList.Item(i)
							ReadProjSetting(doc, Nothing, "默认方案", "", "None")

							'生成C1报表对象
							GenerateDocument(PrintObject, MarginLeft, MarginTop, MarginRight, MarginBottom)
							.PageSettings.PrinterSettings.Copies = PrintCopies
						End If
						If ShowProgress Then
							Splash.Hide()
						End If
						If Not BatchPrint Then
							.Print(ShowProgress)
						Else
							BatchPCS_g += 1
							If BatchPCS_g = BatchPCS Then
								.EndDoc()
								.Print(ShowProgress)
								BatchPCS_g = 0
							End If
						End If
						blnPrintSuccess = True
					Catch ex As Exception
						If ShowProgress Then
							Splash.Hide()
							MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
						End If
					End Try
				Next
			End With
		Else
			If ShowProgress Then
				Splash.Show()
				Splash.Refresh()
			End If
			' Here the document is regenerated on every call, including later batch pieces.
			GenerateDocument(PrintObjects, MarginLeft, MarginTop, MarginRight, MarginBottom)
			If ShowProgress Then
				Splash.Hide()
			End If
			doc.PageSettings.PrinterSettings.Copies = PrintCopies
			If Not BatchPrint Then
				doc.Print(ShowProgress)
			Else
				BatchPCS_g += 1
				If BatchPCS_g = BatchPCS Then
					doc.EndDoc()
					doc.Print(ShowProgress)
					BatchPCS_g = 0
				End If
			End If
			blnPrintSuccess = True
		End If

		If ShowProgress Then
			Splash.Dispose()
			Splash = Nothing
		End If
		' In batch mode, resources are kept for the next piece, and clearing BatchPrintFirstPCS
		' makes later calls skip setup.
		If Not BatchPrint Then
			ResouceDispose()
		Else
			BatchPrintFirstPCS = False
		End If

		' In batch mode this also fires on calls that only counted a piece without printing. The
		' event carries the IDs and the resolved data window.
		If blnPrintSuccess Then
			Dim AfterPrintE As New EventHandler.AfterPrintEventArgs
			AfterPrintE.m_PrintID = PrintID
			AfterPrintE.m_PrintTypeID = PrintTypeID
			AfterPrintE.ParentID = ParentID
			AfterPrintE.FormatID = FormatID
			AfterPrintE.AttachPrintID = AttachPrintID
			AfterPrintE._FormatedDataWindow = ModPrint.FormatedDataWindow
			IEventHandler._AfterPrint(AfterPrintE)
			AfterPrintE = Nothing
		End If

		Return blnPrintSuccess
	End Function

End Module
