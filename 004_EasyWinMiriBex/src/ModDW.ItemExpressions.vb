' Recalculates dependent input controls of a DataWindow after one field changes.
' ExeBaseItemExpression walks the window's controls. For each control whose DB_Expression mentions
' the changed field, it reevaluates that expression through GetBaseItemExpressionValue.
' FieldInExpress decides whether an expression mentions the field. Option Strict Off lets the
' members be reached late-bound through Object.
Option Strict Off
Option Explicit On

Imports Easy.Win.Input

Partial Module ModDW

    Public Sub ExeBaseItemExpression(ByVal dw As DataWindow, ByVal Name As String)
        Dim Obj As Object
        For Each Obj In dw.ControlsX
            If TypeOf Obj Is EasyTextBox _
                OrElse TypeOf Obj Is EasyComboBox _
                OrElse TypeOf Obj Is EasyDatePicker _
                OrElse TypeOf Obj Is EasyCheckBox _
                OrElse TypeOf Obj Is EasyRadioButton _
                OrElse TypeOf Obj Is EasyNumericBox Then

                If Obj.DB_Expression <> "" Then
                    ' Skips the control bound to the changed field itself, comparing its
                    ' DB_FieldName (or its Name when that is empty) without regard to case.
                    If LCase(IIf(Obj.DB_FieldName <> "", Obj.DB_FieldName, Obj.Name)) <> LCase(Name) Then
                        If FieldInExpress(Obj.DB_Expression, Name) = True Then
                            ' Combo boxes reload their item source before the new value is
                            ' assigned.
                            If TypeOf Obj Is EasyComboBox Then
                                dw.GetBaseItemSourceString(Obj)
                            End If
                            Obj.Value = GetBaseItemExpressionValue(dw, Obj.DB_Expression)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Function FieldInExpress(ByVal Expression As String, ByVal Name As String) As Boolean
        Dim tmp As String, i As Integer
        Dim Pos1 As Integer, Pos2 As Integer, CharPos1 As Integer, CharPos2 As Integer
        Dim tmpName As String
        If Microsoft.VisualBasic.Left(Expression, 4) <> "@DB:" Then
            'Not @DB:
            For i = 1 To Len(Expression)
                ' Plain expressions are split on operators, parentheses, quotes, commas and
                ' spaces; for "Qty*Price" the tokens are "Qty" then "Price", so Name "price"
                ' matches case-insensitively.
                Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, i, 1)) <> 0 AndAlso i <= Len(Expression)
                    i = i + 1
                Loop
                CharPos1 = i
                i = i + 1
                Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, i, 1)) = 0 AndAlso i <= Len(Expression)
                    i = i + 1
                Loop
                CharPos2 = i - 1
                tmp = Mid(Expression, CharPos1, CharPos2 - CharPos1 + 1)
                If LCase(Trim(tmp)) = LCase(Name) Then
                    Return True
                End If
            Next
        Else
            'is @DB:
            Pos1 = InStr(Expression, "[")
            ' Expressions starting with @DB: mention fields only inside square brackets, so
            ' "[Qty]" yields "Qty"; finding no match leaves the result False.
            If Pos1 > 0 Then
                Do While Pos1 > 0
                    If Pos1 > 0 Then
                        Pos2 = InStr(Pos1 + 1, Expression, "]")
                        If Pos2 > 0 Then
                            tmpName = Mid(Expression, Pos1 + 1, Pos2 - Pos1 - 1)
                            If LCase(Trim(tmpName)) = LCase(Name) Then
                                Return True
                            End If
                        End If
                    End If
                    Pos1 = InStr(Pos1 + 1, Expression, "[")
                Loop
            End If
        End If
    End Function

End Module
