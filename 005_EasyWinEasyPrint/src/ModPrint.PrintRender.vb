' PrintRender picks one of two rendering paths for a record set. It looks up a stored XML layout
' in t_pnt_form by class, parent and format. If a layout is found, the whole DataTable goes to the
' XML preview or print routine. If not, it loads the custom print DataWindow, copies the first
' row's values into the window's field-bound controls, and previews or prints that window. The
' Preview flag chooses between preview and print on both paths.
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports Easy.Win.EasyType
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere

Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop


Partial Friend Module ModPrint
    Public Sub PrintRender(ByVal Preview As Boolean, ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, _
                           Optional ByVal ReportDefinitionXmlFileName As String = "", Optional ByVal ReportName As String = "", Optional ByVal ShowPrinterSettingsDialog As Boolean = True, Optional ByVal ShowProgress As Boolean = True)

        Dim SqlTxt As String
        ' For the Other class, ParentID is left out of the lookup, so the template is matched on
        ' class and format only. Single quotes in the IDs are doubled so each ID stays inside its
        ' SQL string literal.
        If ClassID = PrintTemplateClassEnum.Other Then
            SqlTxt = "Select FXmlDocument from t_pnt_form Where FClass=" & ClassID & " And FFormatID='" & Replace(FormatID, "'", "''") & "'"
        Else
            SqlTxt = "Select FXmlDocument from t_pnt_form Where FClass=" & ClassID & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'"
        End If
        ' An empty result selects the DataWindow path. Any non-empty stored layout selects the XML
        ' path, which receives the whole table instead of only its first row.
        If CnnMain.GetSingleValue(SqlTxt) = "" Then

            ' On this path an empty table prints and previews nothing, and no DataWindow is
            ' created.
            If RecordSource.Rows.Count > 0 Then
                Dim dvBill As DataWindow = MiriBex.GetCustomPrintDataWindow(ClassID, ParentID, FormatID)
                ' Only row 0 feeds the controls. A control whose field name is blank or is not a
                ' column of RecordSource keeps whatever value the window gave it.
                For Each obj In dvBill.ControlsList
                    If TypeOf obj Is EasyTextBox OrElse TypeOf obj Is EasyRadioButton Then
                        If obj.DB_FieldName <> "" Then
                            Dim i As Integer = RecordSource.Columns.IndexOf(obj.DB_FieldName)
                            If Not i < 0 Then
                                obj.Value = IsNull(RecordSource.Rows(0).Item(obj.DB_FieldName), "")
                            End If
                        End If
                    ElseIf TypeOf obj Is EasyCheckBox Then
                        If obj.DB_FieldName <> "" Then
                            Dim i As Integer = RecordSource.Columns.IndexOf(obj.DB_FieldName)
                            If Not i < 0 Then
                                ' A null field counts as False. The boolean result is stored in
                                ' the check box as 1 or 0.
                                obj.Value(False) = IIf(IsNull(RecordSource.Rows(0).Item(obj.DB_FieldName), False, ""), 1, 0)
                            End If
                        End If
                    ElseIf TypeOf obj Is EasyImage Then
                        If Trim(obj.DB_FieldName) <> "" Then
                            Dim i As Integer = RecordSource.Columns.IndexOf(obj.DB_FieldName)
                            If Not i < 0 Then
                                ' SingleField images keep their bytes in the column. Every other
                                ' store type keeps a file name, which is joined to a server
                                ' location further down.
                                If obj.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                                    If Not IsDBNull(RecordSource.Rows(0).Item(obj.DB_FieldName)) Then
                                        obj.StoreFileData = RecordSource.Rows(0).Item(obj.DB_FieldName)
                                        ' A zero-length byte array is treated like a null field,
                                        ' so both the stored data and the image are cleared.
                                        If obj.StoreFileData.Length > 0 Then
                                            Dim mstr As New System.IO.MemoryStream(CType(obj.StoreFileData, Byte()))
                                            obj.Image = Image.FromStream(mstr)
                                            mstr = Nothing
                                        Else
                                            obj.StoreFileData = Nothing
                                            obj.image = Nothing
                                        End If
                                    Else
                                        obj.StoreFileData = Nothing
                                        obj.image = Nothing
                                    End If
                                Else
                                    obj.Image = Nothing
                                    If IsNull(RecordSource.Rows(0).Item(obj.DB_FieldName), "") <> "" Then
                                        ' The location is built as the image server address, then
                                        ' the segment GetSubString returns for index 1 of
                                        ' DB_ServerStorePath split on "|", then "/" and the field
                                        ' value. For example, server S, segment P and file F give
                                        ' S & P & "/" & F.
                                        obj.ImageLocation = ImageLoadServer(CnnMain) & GetSubString(obj.DB_ServerStorePath, "|", 1) & "/" & RecordSource.Rows(0).Item(obj.DB_FieldName)
                                    Else
                                        ' A null or empty file name clears the location, so no
                                        ' stale image from an earlier location is shown.
                                        obj.ImageLocation = ""
                                    End If
                                    obj.StoreFileData = Nothing
                                End If
                            End If
                        End If
                    ElseIf TypeOf obj Is BarCode OrElse TypeOf obj Is BarCode2 Then
                        If Trim(obj.DB_FieldName) <> "" Then
                            Dim i As Integer = RecordSource.Columns.IndexOf(obj.DB_FieldName)
                            If Not i < 0 Then
                                obj.Text = IsNull(RecordSource.Rows(0).Item(obj.DB_FieldName), "", "")
                            End If
                        End If
                    ElseIf TypeOf obj Is EasyColor Then
                        If Trim(obj.DB_FieldName) <> "" Then
                            Dim i As Integer = RecordSource.Columns.IndexOf(obj.DB_FieldName)
                            If Not i < 0 Then
                                ' A null color field falls back to the control's EmptyColorRGB.
                                obj.Value(False) = IsNull(RecordSource.Rows(0).Item(obj.DB_FieldName), obj.EmptyColorRGB, "")
                            End If
                        End If
                    End If
                Next
                ' This runs only after every bound control has been filled, and before the window
                ' is handed to preview or print.
                MiriBex.SetFormatPrintData(dvBill)
                If Preview Then
                    PreviewFormated(ClassID, ParentID, FormatID, "", dvBill)
                Else
                    PrintFormated(ClassID, ParentID, FormatID, "", dvBill, ShowPrinterSettingsDialog, ShowProgress)
                End If
                ' The window is disposed only after the preview or print call returns.
                dvBill.Dispose()
                dvBill = Nothing
            End If
        Else
            If Preview Then
                ' Only this path uses ReportDefinitionXmlFileName and ReportName. ShowProgress is
                ' passed only on the DataWindow print path.
                PreviewFormatedXML(ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName)
            Else
                PrintFormatedXML(ClassID, ParentID, FormatID, RecordSource, ReportDefinitionXmlFileName, ReportName, ShowPrinterSettingsDialog)
            End If
        End If
    End Sub
End Module
