' Holds designer helpers that check a bill's base-table insert, build Left Outer Join clauses,
' find input controls by field name, escape text and decide whether a grid column needs a join.
' GetRelation and GetAlias share the module-level Relation array and its count Relations, which
' acts as a registry of joins already emitted. GetAlias only finds a relation once GetRelation has
' recorded it. So a join that hangs off another join's alias must be requested after the join it
' depends on.
Imports Easy.Win
Imports Easy.Win.Input


Partial Module ModBillDesign


    ''' <summary>
    ''' Runs a trial insert of the page's bound fields inside a transaction that is always rolled
    ''' back, so nothing is kept. Returns True if the insert succeeds, or if a transaction is
    ''' already open, in which case nothing is tried.
    ''' </summary>
    Private Function ValidityBaseInsertSQL(ByVal Form As frmBillDesigner) As Boolean
        If Cnn.TransBegined Then Return True
        Dim FieldList As String
        Dim ValueList As String
        Dim FieldMode As String
        Dim FieldValue As String
        Dim Obj As Object
        For Each Obj In GetControls(Form.Page)
            If TypeOf Obj Is EasyTextBox OrElse TypeOf Obj Is EasyComboBox OrElse _
            TypeOf Obj Is EasyDatePicker OrElse TypeOf Obj Is EasyCheckBox OrElse _
            TypeOf Obj Is EasyRadioButton OrElse TypeOf Obj Is EasyNumericBox OrElse _
            TypeOf Obj Is EasyColor Then
                If Obj.DB_Update Then
                    FieldList = FieldList & IIf(Trim(FieldList) <> "", ",", "") & _
                        Obj.DB_FieldName

                    ' An empty mark means the value is written unquoted, so the non-date branch
                    ' below passes it through Val and a blank box becomes 0.
                    FieldMode = EasyFC.GetMark(Obj.DataType)
                    If TypeOf Obj Is EasyDatePicker Then
                        FieldValue = Format(Now, "yyyy-MM-dd")
                    Else
                        ' Key fields are given the literal 0, which matches the 0-id rows deleted
                        ' below.
                        If Obj.DB_DBKey Then
                            FieldValue = 0
                        Else
                            FieldValue = EasyFC.SQLEncode(IIf(FieldMode = "", Val(EasyFC.IsNull(Obj.Value, "", "", False)), Obj.Value))
                        End If
                    End If
                    ValueList = ValueList & IIf(Trim(ValueList) <> "", ",", "") & _
                                FieldMode & FieldValue & FieldMode
                End If

            ElseIf TypeOf Obj Is EasyImage OrElse TypeOf Obj Is EasyDocument Then
                If Obj.DB_FieldName <> "" And Obj.DB_Update Then
                    FieldList = FieldList & IIf(Trim(FieldList) <> "", ",", "") & _
                        Obj.DB_FieldName
                    ' Store type 0 binds the column to a named Image parameter holding DBNull. Any
                    ' other store type inserts an empty string literal.
                    If Obj.DB_StoreType = 0 Then
                        ValueList = ValueList & IIf(Trim(ValueList) <> "", ",", "") & _
                            "@" & Obj.DB_FieldName
                        Dim Obja
                        Obja = Cnn.NewParameter("@" & Obj.DB_FieldName, SqlDbType.Image)
                        Obja.Value = DBNull.Value
                        Cnn.Command.Parameters.Add(Obja)
                        Obja = Nothing
                    Else
                        ValueList = ValueList & IIf(Trim(ValueList) <> "", ",", "") & _
                            "''"
                    End If
                End If
            End If
        Next

        Dim Valid As Boolean
        Cnn.BeginTrans()
        Try
            ' Clears any leftover 0-id row first so an earlier one cannot make the insert fail.
            ' The key column is FBillID for template class 0 and FID otherwise.
            Cnn.Execute("Delete from " & Form.UpdateTableName & " Where " & _
                        IIf(Form.TemplateClass = 0, "FBillID", "FID") & "=0")
            Cnn.Execute("insert into " & Form.UpdateTableName & "(" & _
            FieldList & ")Values(" & ValueList & ")")

            ' Only reached if both statements run; any exception is swallowed and leaves Valid
            ' False.
            Valid = True
        Catch ex As Exception

        End Try

        Cnn.RollbackTrans()

        ' Parameters added for image and document fields stay on the shared command, so they are
        ' removed here.
        Cnn.Command.Parameters.Clear()
        Return Valid
    End Function

    ''' <summary>
    ''' Emits a join only once per distinct relation. A repeat request returns an empty string and
    ''' the existing index through RelationIndex. A new one is appended to Relation, given an alias
    ''' and returned as join text.
    ''' </summary>
    Private Function GetRelation(ByVal TableName As String, ByVal FieldName As String, _
    ByVal RelationTableName As String, ByVal RelationField As String, _
    Optional ByVal ActTableName As String = "", Optional ByVal ActFieldName As String = "", _
    Optional ByVal ActRelationTableName As String = "", Optional ByVal ActRelationField As String = "", _
    Optional ByRef RelationIndex As Integer = -1) As String
        Dim Index As Integer
        For Index = 0 To Relations - 1
            If UCase(Trim(Relation(Index).TableName)) = UCase(Trim(TableName)) And _
            UCase(Trim(Relation(Index).FieldName)) = UCase(Trim(FieldName)) And _
            UCase(Trim(Relation(Index).RelationTableName)) = UCase(Trim(RelationTableName)) And _
            UCase(Trim(Relation(Index).RelationField)) = UCase(Trim(RelationField)) And _
            UCase(Trim(Relation(Index).ActFieldName)) = UCase(Trim(ActFieldName)) Then
                GetRelation = ""
                RelationIndex = Index
                Exit Function
            End If
        Next

        ' Grows the array by one slot at index Relations; the count is bumped only after the
        ' clause is built.
        ReDim Preserve Relation(Relations)
        Dim Rels As Integer
        Rels = Relations
        Relation(Rels).TableName = TableName
        Relation(Rels).FieldName = FieldName
        Relation(Rels).RelationTableName = RelationTableName
        Relation(Rels).RelationField = RelationField

        If Trim(ActFieldName) = "" Then
            ' For example, Bill, CustID, Cust and ID give the alias Bill_Cust_CustID_ID. A
            ' non-empty ActFieldName X gives Bill_X_Cust_CustID_ID instead.
            Relation(Rels).TableAlias = Trim(TableName) & "_" & Trim(RelationTableName) & "_" & _
                                        Trim(FieldName) & "_" & Trim(RelationField)
        Else
            Relation(Rels).TableAlias = Trim(TableName) & "_" & ActFieldName & "_" & Trim(RelationTableName) & "_" & _
                                        Trim(FieldName) & "_" & Trim(RelationField)
            Relation(Rels).ActFieldName = ActFieldName
        End If

        If Trim(ActTableName) <> "" Then
            ' Joins onto an earlier join's alias rather than the base table. ActFieldName is
            ' looked up as that relation's field name, with an empty ActFieldName.
            TableName = GetAlias(ActTableName, ActFieldName, ActRelationTableName, ActRelationField, "")
        End If

        ' Continuing the example: " Left Outer Join Cust Bill_Cust_CustID_ID On
        ' Bill.CustID=Bill_Cust_CustID_ID.ID".
        GetRelation = " Left Outer Join " & RelationTableName & " " & _
            Relation(Relations).TableAlias & _
             " On " & TableName & "." & FieldName & "=" & Relation(Relations).TableAlias & "." & RelationField
        RelationIndex = Relations
        Relations = Relations + 1
    End Function

    ''' <summary>
    ''' Uses the same case-insensitive, trimmed five-way match as GetRelation. Returns Nothing when
    ''' no recorded relation matches.
    ''' </summary>
    Private Function GetAlias(ByVal TableName As String, ByVal FieldName As String, _
    ByVal RelationalTableName As String, ByVal RelationField As String, Optional ByVal ActFieldName As String = "") As String
        Dim Index As Integer
        For Index = 0 To Relations - 1
            If UCase(Trim(Relation(Index).TableName)) = UCase(Trim(TableName)) And _
            UCase(Trim(Relation(Index).FieldName)) = UCase(Trim(FieldName)) And _
            UCase(Trim(Relation(Index).RelationTableName)) = UCase(Trim(RelationalTableName)) And _
            UCase(Trim(Relation(Index).RelationField)) = UCase(Trim(RelationField)) And _
            UCase(Trim(Relation(Index).ActFieldName)) = UCase(Trim(ActFieldName)) Then
                GetAlias = Relation(Index).TableAlias
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the first of the six basic input control types whose DB_FieldName matches, ignoring
    ''' case, or Nothing. Types are compared by name, so EasyColor is not searched here.
    ''' </summary>
    Private Function GetBaseObj(ByVal Container As Easy.Win.Input.Panel, ByVal FieldName As String)
        Dim Obj As Object
        For Each Obj In GetControls(Container)
            If Obj.GetType.Name <> "EasyTextBox" AndAlso Obj.GetType.Name <> "EasyComboBox" AndAlso _
            Obj.GetType.Name <> "EasyDatePicker" AndAlso Obj.GetType.Name <> "EasyCheckBox" AndAlso _
            Obj.GetType.Name <> "EasyRadioButton" AndAlso Obj.GetType.Name <> "EasyNumericBox" Then
                GoTo m0
            End If
            If LCase(Obj.DB_FieldName) = LCase(FieldName) Then
                GetBaseObj = Obj
                Exit For
            End If
m0:
        Next
    End Function

    Public Function TranMark(ByVal Value As String) As String
        'Make Format Text
        Dim Index As Integer
        ' Doubles every tab. The next search starts two places on so the pair just inserted is
        ' skipped; for example "a;b" becomes "a;;b" in the loop below.
        Index = InStr(1, Value, vbTab)
        Do Until Index <= 0
            Value = Left(Value, Index - 1) & vbTab & vbTab & Mid(Value, Index + 1)
            Index = InStr(Index + 2, Value, vbTab)
        Loop
        Index = InStr(1, Value, ";")
        Do Until Index <= 0
            Value = Left(Value, Index - 1) & ";;" & Mid(Value, Index + 1)
            Index = InStr(Index + 2, Value, ";")
        Loop
        TranMark = Value
    End Function

    ''' <summary>
    ''' True when another non-updatable column points at this column's field through
    ''' DB_SelActiveByField or DB_RelationField. Otherwise it falls through to the default False.
    ''' </summary>
    Private Function Grid_MustJoin(ByVal Grid As EasyGrid, ByVal Col As Integer) As Boolean
        Dim Index As Integer
        For Index = 0 To Grid.Cols.Count - 1
            If Index <> Col AndAlso Not Grid.Cols(Index).Update Then
                If LCase(Grid.Cols(Index).DB_SelActiveByField) = LCase(Grid.Cols(Col).FieldName) OrElse _
                LCase(Grid.Cols(Index).DB_RelationField) = LCase(Grid.Cols(Col).FieldName) Then
                    Return True
                End If
            End If
        Next
    End Function
End Module
