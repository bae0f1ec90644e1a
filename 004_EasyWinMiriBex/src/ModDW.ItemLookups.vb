' Resolves named controls on a DataWindow and finds control or grid references inside expression
' text. GetBaseItemInExpression and GetGridInExpression both scan from a ByRef start position,
' split on the same delimiter set, and return the first match along with its text and start
' position. BaseItemEditor and the Grid overloads do the lookups that decide whether a token
' counts as a match. The container and Button accessors are type-checked lookups that return
' Nothing when the name is unknown or the control is of another type.
Imports System.Data.SqlClient
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports System.Drawing.Printing
Imports System.Math

Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Microsoft.VisualBasic.DateAndTime

Partial Friend Module ModDW

    ''' <summary>
    ''' Returns the first non-numeric token at or after Locate that names an editor control, setting
    ''' Name to it and Locate to its first character; if none resolves, returns Nothing and leaves
    ''' both ByRef arguments unchanged.
    ''' </summary>
    Private Function GetBaseItemInExpression(ByVal dw As DataWindow, ByVal Expression As String, ByRef Name As String, ByRef Locate As Integer) As Object
        Dim L As Integer
        Dim Lc As Integer
        Dim N1 As Integer
        Dim N As String
        L = Locate
        Do While L <= Len(Expression)
            ' Mid past the end gives an empty string, and InStr of an empty string returns the
            ' start position, so only the L <= Len test stops this skip at the end of the text.
            Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, L, 1)) And L <= Len(Expression)
                L = L + 1
            Loop
            Lc = L
            L = L + 1
            Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, L, 1)) = 0 And L <= Len(Expression)
                L = L + 1
            Loop
            N1 = L - 1
            ' For "price*qty" from 1: Lc=1, the scan stops on "*" at 6, N1=5, so N is "price".
            N = Mid(Expression, Lc, N1 - Lc + 1)
            Dim V As Object
            ' Numeric literals are never looked up, so "12" in "12*qty" is passed over.
            If Not IsNumeric(N) Then
                V = BaseItemEditor(dw, N)
            End If
            If Not V Is Nothing Then
                Name = N
                Locate = Lc
                Return V
            End If
        Loop
    End Function

    ''' <summary>
    ''' Looks the name up first as a bound field name, then as a control name; the result is
    ''' returned only when it is one of the editor types listed, otherwise Nothing.
    ''' </summary>
    Public ReadOnly Property BaseItemEditor(ByVal dw As DataWindow, ByVal Name As String) As Object
        Get
            If Name <> "" Then
                Dim V As Object
                V = dw.ControlsBaseByFieldName(Name)
                If V Is Nothing Then V = dw.ControlsBaseByName(Name)
                If TypeOf V Is EasyTextBox Then
                    Return V
                ElseIf TypeOf V Is EasyComboBox Then
                    Return V
                ElseIf TypeOf V Is EasyDatePicker Then
                    Return V
                ElseIf TypeOf V Is EasyCheckBox Then
                    Return V
                ElseIf TypeOf V Is EasyRadioButton Then
                    Return V
                ElseIf TypeOf V Is EasyNumericBox Then
                    Return V
                ElseIf TypeOf V Is EasyDocument Then
                    Return V
                ElseIf TypeOf V Is EasyColor Then
                    Return V
                ElseIf TypeOf V Is EasyImage Then
                    Return V
                ElseIf TypeOf V Is BarCode Then
                    Return V
                ElseIf TypeOf V Is BarCode2 Then
                    Return V
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes Value late-bound, so Name must resolve through BaseItemEditor.
    ''' </summary>
    Public Property BaseItemValue(ByVal dw As DataWindow, ByVal Name As String) As Object
        Get
            Return BaseItemEditor(dw, Name).Value
        End Get
        Set(ByVal Value As Object)
            BaseItemEditor(dw, Name).Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds the first gridfooter1(grid,col), gridfooter2(grid,col) or griditem(grid,col) call. On
    ''' success it sets Name to the whole call text, Locate to its start, ColIndex to the column and
    ''' Footer to the trailing digit.
    ''' </summary>
    Private Function GetGridInExpression(ByVal dw As DataWindow, ByVal Expression As Object, Optional ByRef Name As String = Nothing, Optional ByRef Locate As Integer = 1, Optional ByRef ColIndex As Integer = -1, Optional ByRef Footer As Integer = 1) As EasyGrid
        Dim L As Integer
        Dim Lc As Integer
        Dim N As String
        Dim Ft As Integer
        L = Locate
        Do While L <= Len(Expression)
            Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, L, 1)) > 0 And L <= Len(Expression)
                L = L + 1
            Loop
            Dim N1 As Integer
            Dim Ls As Integer
            Ls = L
            Lc = L
            L = L + 1
            ' Reads up to the next "(", so the slice can hold several tokens in front of the
            ' function name.
            Do While InStr(1, "(", Mid(Expression, L, 1)) = 0 And L <= Len(Expression)
                L = L + 1
            Loop
            N1 = L - 1
            N = Mid(Expression, Lc, N1 - Lc + 1)
            Ft = N.Length
            ' Walks back to the last delimiter so only the identifier directly before "(" remains.
            ' For "1+GridItem(,Qty)" the slice "1+GridItem" trims to "GridItem", and Ls becomes
            ' 1+2=3.
            Do While Ft > 0 AndAlso InStr(1, "+&-*/()=<>^',"" ", N.Substring(Ft - 1, 1)) = 0
                Ft = Ft - 1
            Loop
            N = N.Substring(Ft)
            Ls = Lc + Ft
            ' Other identifiers do not match; the outer loop resumes at the "(" and keeps
            ' searching.
            If LCase(N) = "gridfooter1" OrElse LCase(N) = "gridfooter2" OrElse LCase(N) = "griditem" Then
                Lc = N1 + 2
                L = Lc + 1
                Do While InStr(1, ",", Mid(Expression, L, 1)) = 0 And L <= Len(Expression)
                    L = L + 1
                Loop
                N1 = L - 1
                Dim G As String
                G = Mid(Expression, Lc, N1 - Lc + 1)
                Dim g1 As EasyGrid
                ' An empty grid argument, as in "GridItem(,Qty)", falls back to the parameterless
                ' Grid lookup.
                If G = "" Then
                    g1 = dw.Grid
                Else
                    g1 = dw.Grid(G)
                End If
                If Not g1 Is Nothing Then
                    Lc = N1 + 2
                    L = Lc + 1
                    Do While InStr(1, ")", Mid(Expression, L, 1)) = 0 And L <= Len(Expression)
                        L = L + 1
                    Loop
                    N1 = L - 1
                    Ft = L
                    Dim ColName As String
                    ColName = Mid(Expression, Lc, N1 - Lc + 1)
                    ' An unknown column makes the whole match return Nothing, even though the grid
                    ' exists.
                    ColIndex = g1.Cols.IndexOf(ColName, False)
                    If ColIndex = -1 Then
                        g1 = Nothing
                    Else
                        ' For "GridFooter1(Lines,Amount)" the ")" is at 25 and Ls=1, so Name is
                        ' the full 25-character call.
                        Name = Mid(Expression, Ls, Ft - Ls + 1)
                        ' The last character of the identifier gives the row: gridfooter1 gives 1,
                        ' gridfooter2 gives 2, and griditem gives Val("m") = 0.
                        Footer = Val(Strings.Right(N, 1))
                    End If
                End If
                ' Locate is set even when the grid or column is not found, so the caller can see
                ' where the failed call started.
                Locate = Ls
                Return g1
            End If
        Loop
    End Function

    ''' <summary>
    ''' The update table name takes priority over the control name when both could match.
    ''' </summary>
    Public ReadOnly Property Grid(ByVal dw As DataWindow, ByVal Name As String) As EasyGrid
        Get
            If Name <> "" Then
                Dim V As Object
                V = dw.ControlsGridByUpdateTableName(Name)
                If V Is Nothing Then V = dw.ControlsGridByName(Name)
                If Not V Is Nothing AndAlso TypeOf V Is EasyGrid Then Return V
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the first grid enumerated from the table-name map, then the name map, then
    ''' ControlsX; returns Nothing when the form has no grid.
    ''' </summary>
    Public ReadOnly Property Grid(ByVal dw As DataWindow) As EasyGrid
        Get
            Dim O As Object
            For Each O In dw.ControlsGridByUpdateTableName.Values
                Return O
            Next
            For Each O In dw.ControlsGridByName.Values
                Return O
            Next
            For Each O In dw.ControlsX
                If TypeOf O Is EasyGrid Then
                    Return O
                End If
            Next
        End Get
    End Property

    Public ReadOnly Property Grids(ByVal dw As DataWindow) As DataWindow.GridCollection
        Get
            Dim Gr As New DataWindow.GridCollection
            Gr.DataWindow = dw
            ' The build flag is set only while the form's grids are added and is cleared before
            ' the collection is returned.
            Gr.build = True
            Dim O As Object
            For Each O In dw.ControlsX
                If TypeOf O Is EasyGrid Then
                    Gr.Add(O)
                End If
            Next
            Gr.build = False
            Return Gr
        End Get
    End Property

    ''' <summary>
    ''' This lookup and the three that follow go through ControlsContainer and return Nothing when
    ''' the control is of another type.
    ''' </summary>
    Public ReadOnly Property TabControl(ByVal dw As DataWindow, ByVal Name As String) As C1DockingTab
        Get
            Dim O As Object
            O = dw.ControlsContainer(Name)
            If TypeOf O Is C1DockingTab Then
                Return O
            End If
        End Get
    End Property

    Public ReadOnly Property GroupBox(ByVal dw As DataWindow, ByVal Name As String) As System.Windows.Forms.GroupBox
        Get
            Dim O As Object
            O = dw.ControlsContainer(Name)
            If TypeOf O Is System.Windows.Forms.GroupBox Then
                Return O
            End If
        End Get
    End Property

    Public ReadOnly Property Panel(ByVal dw As DataWindow, ByVal Name As String) As System.Windows.Forms.Panel
        Get
            Dim O As Object
            O = dw.ControlsContainer(Name)
            If TypeOf O Is System.Windows.Forms.Panel Then
                Return O
            End If
        End Get
    End Property

    Public ReadOnly Property SplitContainer(ByVal dw As DataWindow, ByVal Name As String) As System.Windows.Forms.SplitContainer
        Get
            Dim O As Object
            O = dw.ControlsContainer(Name)
            If TypeOf O Is System.Windows.Forms.SplitContainer Then
                Return O
            End If
        End Get
    End Property

    ''' <summary>
    ''' Scans every control and matches CommandName or Name case-insensitively; the first match in
    ''' ControlsX order wins.
    ''' </summary>
    Public ReadOnly Property Button(ByVal dw As DataWindow, ByVal Name As String) As Easy.Win.Input.Button
        Get
            Dim O As Object
            For Each O In dw.ControlsX
                If TypeOf O Is Easy.Win.Input.Button Then
                    If LCase(O.CommandName) = LCase(Name) OrElse LCase(O.Name) = LCase(Name) Then
                        Return O
                    End If
                End If
            Next
        End Get
    End Property

End Module
