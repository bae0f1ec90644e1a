Imports Easy.Win
Imports Easy.Win.Input

Partial Class frmPrintFormatNew

    ''' <summary>
    ''' Starts a new print format from the layout of bill template TemplateID: its labels, fields
    ''' (as text fields with their label), lines and grids with their columns, at the places they
    ''' have on the bill.
    ''' </summary>
    Private Sub LoadFromBillTemplate(ByVal MF As frmPrintDesigner, ByVal TemplateID As Object)
        ' An empty or missing template ID adds nothing.
        Dim ID As String = TemplateID & ""
        If ID = "" Then Exit Sub
        Dim fc As New System.Drawing.FontConverter
        For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select * from t_m_ctl_label Where FTemplateID=@p0", ID).Rows
            Dim l As New EasyLabel
            l.AutoSize = False
            l.Text = dr("FText") & ""
            PlaceFromBill(l, dr, fc)
            AddFromBill(MF, l, "Label")
        Next
        ' Only rows with a field name are read, and hidden ones (FVisible 0 or empty) are skipped.
        For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select * from t_m_ctl_base Where FTemplateID=@p0 And FFieldName<>''", ID).Rows
            If Val(dr("FVisible") & "") = 0 Then Continue For
            Dim t As New EasyTextBox
            t.LabelText = dr("FLabelText") & ""
            ' The label is shown only when the bill gave one.
            t.ShowLabel = t.LabelText <> ""
            t.DB_FieldName = dr("FFieldName") & ""
            t.DataType = Val(dr("FDataType") & "")
            t.Format = dr("FFormat") & ""
            t.BorderStyle = EasyTextBox.BorderStyleEnum.FixedBottomLine
            PlaceFromBill(t, dr, fc)
            AddFromBill(MF, t, "TextBox")
        Next
        For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select * from t_m_ctl_line Where FTemplateID=@p0", ID).Rows
            Dim ln As New Easy.Win.Input.Line
            ' Lines pass Nothing for the converter, so no font is read for them.
            PlaceFromBill(ln, dr, Nothing)
            ln.LineStyle = Val(dr("FLineStyle") & "")
            AddFromBill(MF, ln, "Line")
        Next
        For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select * from t_m_ctl_grid Where FTemplateID=@p0", ID).Rows
            Dim g As New Easy.Win.EasyGrid
            g.AllowEditing = False
            g.UpdateTableName = dr("FUpdateTableName") & ""
            g.SourceString = dr("FSourceString") & ""
            g.DB_GridID = Val(dr("FGridID") & "")
            PlaceFromBill(g, dr, fc)
            ' Columns are read for this grid's ID in FIndex order, so the print grid keeps the
            ' bill's column order and leaves out hidden columns.
            For Each cr As DataRow In ModDesign.GetTable(Cnn, "Select * from t_m_ctl_gridcol Where FTemplateID=@p0 And FGridID=@p1 Order by FIndex", ID, dr("FGridID")).Rows
                If Val(cr("FVisible") & "") = 0 Then Continue For
                Dim c As EasyGrid.Column = g.Cols.Add
                c.FieldName = cr("FFieldName") & ""
                c.Caption = cr("FCaption") & ""
                c.Width = Val(cr("FWidth") & "")
                c.FieldType = Val(cr("FFieldType") & "")
                c.Format = cr("FFormat") & ""
            Next
            AddFromBill(MF, g, "Grid")
        Next
    End Sub

    Private Sub PlaceFromBill(ByVal c As Control, ByVal dr As DataRow, ByVal fc As System.Drawing.FontConverter)
        ' Missing or non-numeric positions become 0 through Val.
        c.SetBounds(Val(dr("FLeft") & ""), Val(dr("FTop") & ""), Val(dr("FWidth") & ""), Val(dr("FHeight") & ""))
        If fc IsNot Nothing AndAlso dr.Table.Columns.Contains("FFont") AndAlso (dr("FFont") & "") <> "" Then
            Try
                ' A font string that cannot be converted is ignored, and the control keeps its
                ' default font.
                c.Font = fc.ConvertFromString(dr("FFont"))
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds directly to the page. Unlike AddNewObject in frmPrintDesigner, no undo entry is
    ''' recorded here.
    ''' </summary>
    Private Sub AddFromBill(ByVal MF As frmPrintDesigner, ByVal c As Control, ByVal Prefix As String)
        c.Name = ModDesign.NewObjectName(MF.Page, Prefix)
        MF.Page.Controls.Add(c)
        ModDesign.AttachDesignObject(c)
    End Sub

End Class
