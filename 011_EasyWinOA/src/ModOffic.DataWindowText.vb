' Fills a text template for a data window by replacing each bracketed name with a value taken from
' the current record, a named grid or a system variable. One configuration row chooses the source
' field, an optional expression, a fill format and a data type. A placeholder gets formatted
' through GetFormatedText only when it refers to the field that row configures. Other names are
' inserted as plain text.
Imports System.io
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip

Imports System.Data.SqlClient
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Data
Imports System.Data.OleDb
Imports Easy.Win.DB
Imports Easy.Win.FC

Imports System.Windows.Forms

Partial Module ModOffic

#Region "数据窗口"
    ''' <summary>
    ''' Scans Text for "[name]" placeholders from left to right and returns the text with each one
    ''' replaced. dr is the configuration row, drSrc is the data record, and dw supplies the update
    ''' table name, its grids and expression evaluation.
    ''' </summary>
    Private Function SetCellTextForDataWindow(ByVal Text As String, ByVal dr As DataRow, ByVal drSrc As DataRow, ByVal dw As Easy.Win.MiriBex.DataWindow) As String
        Dim I, J, K As Integer
        Dim Name As String
        Dim Value As Object
        Dim cGridName As String
        Dim Grid As EasyGrid
        Dim Caption As String
        I = InStr(Text, "[")
        Do While I > 0
            J = InStr(I + 1, Text, "]")
            ' A "[" with no later "]" is left as it is, and the search goes on after it.
            If J > 0 Then
                Caption = ""
                Value = ""
                ' For "[Code]" at I=4 and J=9, the name is Mid(Text, 5, 4), which is "Code".
                Name = Mid(Text, I + 1, J - I - 1)
                ' An empty "[]" always means the field named by the configuration row, whatever
                ' text surrounds it.
                If Name = "" Then
                    ' An empty FSrcDataSet or one equal to the update table reads from the record:
                    ' first a column of drSrc, then a system variable, unless FExpression
                    ' overrides both.
                    If dr.Item("FSrcDataSet") = dw.UpdateTableName OrElse dr.Item("FSrcDataSet") = "" Then
                        If dr.Item("FExpression") = "" Then
                            If drSrc.Table.Columns.IndexOf(dr("FSrcField")) >= 0 Then
                                Value = drSrc.Item(dr.Item("FSrcField"))
                            Else
                                Value = ModMain.EasyWhere.GetSysVariableValue(dr.Item("FSrcField"), True, EasyFC.FieldType.String)
                            End If
                        Else
                            Value = dw.ExecuteExpression(dr.Item("FExpression"))
                        End If
                    ElseIf dr.Item("FSrcDataSet") <> "" Then
                        ' Any other data set names a grid, and no grid of that name leaves the
                        ' value empty.
                        Grid = dw.Grid(dr.Item("FSrcDataSet"))
                        If Grid IsNot Nothing Then
                            If Grid.Cols.IndexOf(dr.Item("FSrcField"), False) >= 0 Then
                                ' The expression is compared in lower case, so the names footer1()
                                ' and footer2() select a column footer in either case.
                                Select Case LCase(dr.Item("FExpression"))
                                    Case "footer1()"
                                        Value = Grid.Cols(dr.Item("FSrcField")).Footer1Value
                                    Case "footer2()"
                                        Value = Grid.Cols(dr.Item("FSrcField")).Footer2Value
                                    Case ""
                                        ' A cell value or a row expression needs a current grid
                                        ' row, and with no row the value stays empty.
                                        If Grid.Row >= 0 Then
                                            Value = Grid.Item(Nothing, dr.Item("FSrcField"), EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                        End If
                                    Case Else
                                        If Grid.Row >= 0 Then
                                            Value = Grid.GetExpressionValue(dr.Item("FExpression"), Grid.Row)
                                        End If
                                End Select

                            End If
                        End If
                    End If
                    Caption = GetFormatedText(Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                Else
                    ' A dot splits the name into a grid or table prefix and a field, as in
                    ' "Detail.Qty".
                    K = InStr(Name, ".")
                    If K = 0 Then
                        ' Field names are compared without regard to case, and only the configured
                        ' field gets the expression and the formatting.
                        If LCase(dr.Item("FSrcField")) = LCase(Name) Then
                            If dr.Item("FExpression") = "" Then
                                If drSrc.Table.Columns.IndexOf(Name) >= 0 Then
                                    Value = drSrc.Item(Name)
                                Else
                                    Value = ModMain.EasyWhere.GetSysVariableValue(Name, True, EasyFC.FieldType.String)
                                End If
                            Else
                                Value = dw.ExecuteExpression(dr.Item("FExpression"))
                            End If
                            Caption = GetFormatedText(Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                        ElseIf drSrc.Table.Columns.IndexOf(Name) >= 0 Then
                            ' A record column that is not the configured field is inserted as raw
                            ' text, with a null value becoming "".
                            Caption = EasyFC.IsNull(drSrc.Item(Name), "", "", False)
                        Else
                            ' A name that is neither the configured field nor a record column is
                            ' looked up as a system variable.
                            Caption = ModMain.EasyWhere.GetSysVariableValue(Name, True, EasyFC.FieldType.String)
                        End If
                    Else
                        ' For "Detail.Qty", K=7, so the prefix is "Detail" and the field is "Qty".
                        cGridName = Strings.Left(Name, K - 1)
                        Name = Mid(Name, K + 1)
                        ' A prefix equal to the update table reads from drSrc, as an undotted name
                        ' does, but it never falls back to a system variable.
                        If LCase(cGridName) = LCase(dw.UpdateTableName) Then
                            If LCase(dr.Item("FSrcField")) = LCase(Name) Then
                                If dr.Item("FExpression") = "" Then
                                    ' A name that is not a column of the record gives an empty value.
                                    If drSrc.Table.Columns.IndexOf(Name) >= 0 Then
                                        Value = drSrc.Item(Name)
                                    Else
                                        Value = ""
                                    End If
                                Else
                                    Value = dw.ExecuteExpression(dr.Item("FExpression"))
                                End If
                                Caption = GetFormatedText(Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                            ElseIf drSrc.Table.Columns.IndexOf(Name) >= 0 Then
                                Caption = EasyFC.IsNull(drSrc.Item(Name), "", "", False)
                            End If
                        Else
                            ' Any other prefix is a grid name, and an unknown grid leaves the
                            ' caption empty.
                            Grid = dw.Grid(cGridName)
                            If Grid IsNot Nothing Then
                                ' Formatting applies only when both the grid and the field equal
                                ' the configured data set and field.
                                Dim DatasetValue As Boolean = False
                                If LCase(dr.Item("FSrcDataSet")) = LCase(cGridName) Then
                                    If LCase(dr.Item("FSrcField")) = LCase(Name) Then
                                        DatasetValue = True
                                    End If
                                End If
                                ' Footers are read from any existing column even without a current
                                ' row, but every other case needs Grid.Row >= 0.
                                Select Case LCase(dr.Item("FExpression"))
                                    Case "footer1()"
                                        If Grid.Cols.IndexOf(Name, False) >= 0 Then
                                            If DatasetValue Then
                                                Caption = GetFormatedText(Grid.Cols(Name).Footer1Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                                            Else
                                                Caption = Grid.Cols(Name).Footer1Value
                                            End If
                                        End If

                                    Case "footer2()"
                                        If Grid.Cols.IndexOf(Name, False) >= 0 Then
                                            If DatasetValue Then
                                                Caption = GetFormatedText(Grid.Cols(Name).Footer2Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                                            Else
                                                Caption = Grid.Cols(Name).Footer2Value
                                            End If
                                        End If
                                    Case Else
                                        If Grid.Row >= 0 Then
                                            If DatasetValue Then
                                                ' An empty expression reads the current cell of the
                                                ' named column, and an unknown column gives an empty
                                                ' value.
                                                If dr.Item("FExpression") = "" Then
                                                    If Grid.Cols.IndexOf(Name, False) >= 0 Then
                                                        Value = Grid.Item(Nothing, Name, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                                    Else
                                                        Value = ""
                                                    End If
                                                Else
                                                    Value = Grid.GetExpressionValue(dr.Item("FExpression"), Grid.Row)
                                                End If

                                                Caption = GetFormatedText(Value, dr.Item("FFillExpress"), dr.Item("FDataType"))
                                            Else
                                                ' A non-configured grid field is read unformatted
                                                ' from the current row's primary buffer.
                                                Caption = Grid.Item(Nothing, Name, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    End If
                End If
                Text = Strings.Left(Text, I - 1) & Caption & Mid(Text, J + 1)
                ' An empty value leaves the next character at I, so the search starts there.
                If Caption = "" Then I = I - 1
            End If
            ' The next search starts just past I, which at this point is where the inserted
            ' caption begins.
            I = InStr(I + 1, Text, "[")
        Loop
        ' With no placeholder left, the rebuilt text is returned, and text that had none is
        ' returned unchanged.
        Return Text
    End Function

#End Region

End Module
