' Checks and maintains grid settings for the bill designer. One routine test-runs a grid's insert
' statement inside a transaction that is always rolled back. Another matches a relation field and
' source table against a grid's columns. A recursive search over the designer page's controls
' finds duplicate grid IDs, which lets SetGridID move a grid to the next free ID.
Imports System.Data.SqlClient
Imports Easy.Win

Partial Module ModBillDesign

    ''' <summary>
    ''' Returns True without testing when a transaction is already open. Returns False when no
    ''' column is marked for update or when executing the statement throws.
    ''' </summary>
    Private Function ValidityGridInsertSQL(ByVal Form As frmBillDesigner, ByVal Grid As Win.EasyGrid) As Boolean
        If Cnn.TransBegined Then
            Return True
        End If

        Dim FieldValues As String, I As Integer, FieldNames As String, Nm As Object

        ' Each updatable column gets a placeholder value: today's date for date columns, 0 for
        ' numeric ones, a null image parameter for image or document columns with the standard
        ' editor, and an empty string otherwise.
        For I = 0 To Grid.Cols.Count - 1
            If Not Grid.Cols(I).Update Then Continue For
            FieldNames = FieldNames & Grid.Cols(I).FieldName & ","
            Select Case Grid.Cols(I).FieldType
                Case Easy.Win.EasyGrid.Column.FieldTypeEnum.[Date]
                    FieldValues = FieldValues & "'" & Format(Now, "yyyy-MM-dd") & "',"
                Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                    FieldValues = FieldValues & "0" & ","
                Case Easy.Win.EasyGrid.Column.FieldTypeEnum.Image, Easy.Win.EasyGrid.Column.FieldTypeEnum.Document
                    If Grid.Cols(I).DB_EditorType = Easy.Win.EasyGrid.Column.EditorTypeEnum.Standard Then
                        FieldValues = FieldValues & "@" & Grid.Cols(I).FieldName & ","
                        Nm = Cnn.NewParameter("@" & Grid.Cols(I).FieldName, SqlDbType.Image)
                        Nm.Value = DBNull.Value
                        Cnn.Command.Parameters.Add(Nm)
                        Nm = Nothing
                    Else
                        FieldValues = FieldValues & "'',"
                    End If
                Case Else
                    FieldValues = FieldValues & "'',"
            End Select
        Next
        If FieldNames = "" Then Exit Function
        FieldNames = "Insert Into " & Grid.UpdateTableName & "(" & Left(FieldNames, Len(FieldNames) - 1)
        FieldValues = Left(FieldValues, Len(FieldValues) - 1)
        FieldNames = FieldNames & ")Values(" & FieldValues & ")"
        ' Deleting rows keyed 0 before the insert avoids a clash with an earlier placeholder row.
        ' Both statements are then undone by the rollback, so the table is left unchanged.
        Cnn.BeginTrans()
        Try
            Cnn.Execute("Delete from " + Grid.UpdateTableName + " Where " & IIf(Form.TemplateClass = 0, "FBillID", "FID") & "=0")
            Cnn.Execute(FieldNames)
            ValidityGridInsertSQL = True
        Catch ex As Exception
        End Try
        Cnn.RollbackTrans()
        ' Clearing the parameters keeps the image parameters off later commands that share this
        ' connection's command object.
        Cnn.Command.Parameters.Clear()
    End Function

    ''' <summary>
    ''' Compares trimmed values without regard to case. Returns False when no column matches.
    ''' </summary>
    Private Function IsByRel(ByVal Obj As Win.EasyGrid, ByVal FieldName As String, ByVal SrcTable As String) As Boolean
        Dim I As Integer
        With Obj
            For I = 0 To .Cols.Count - 1
                If UCase(Trim(.Cols(I).DB_RelationField)) = UCase(Trim(FieldName)) And UCase(Trim(.Cols(I).DB_SrcTable)) = UCase(Trim(SrcTable)) Then
                    Return True
                End If
            Next
        End With
    End Function

    Public Function GridIDExist(ByVal Container As Object, ByVal ID As Int16, ByVal SelGrid As Object) As Boolean
        Dim Obj
        Dim I As Integer
        ' Searches nested containers, meaning tab pages, group boxes, panels and both
        ' split-container panels. The selected grid is skipped so that it is not counted against
        ' its own ID.
        For Each Obj In Container.Controls
            If TypeOf (Obj) Is Easy.Win.EasyGrid Then
                If Obj Is SelGrid Then Continue For
                If Obj.DB_GridID = ID Then Return True
            ElseIf TypeOf (Obj) Is TabControl Then
                For I = 0 To Obj.TabPages.Count - 1
                    If GridIDExist(Obj.TabPages(I), ID, SelGrid) Then Return True
                Next
            ElseIf TypeOf (Obj) Is Win.Input.GroupBox OrElse TypeOf (Obj) Is Win.Input.Panel Then
                If GridIDExist(Obj, ID, SelGrid) Then Return True
            ElseIf TypeOf (Obj) Is Win.Input.SplitContainer Then
                If GridIDExist(Obj.Panel1, ID, SelGrid) Then Return True
                If GridIDExist(Obj.Panel2, ID, SelGrid) Then Return True
            End If
        Next
        Return False
    End Function
    Public Sub SetGridID(ByVal Form As Easy.Designer.frmBillDesigner, ByVal Grid As Easy.Win.EasyGrid)
        ' Example: if another grid already has ID 1 and this grid's ID is 0, the ID starts at 1
        ' and is raised to 2, the first value no other grid uses.
        If Not GridIDExist(Form.Page, Grid.DB_GridID, Grid) Then Exit Sub
        If Grid.DB_GridID = 0 Then Grid.DB_GridID = 1
        Do While GridIDExist(Form.Page, Grid.DB_GridID, Grid)
            Grid.DB_GridID += 1
        Loop
    End Sub

End Module
