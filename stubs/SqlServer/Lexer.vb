' Stand-in for SQL Server (not a database server): splits T-SQL text into tokens for the translator.
Imports System.Text

Namespace SqlServerStandIn

    Friend Enum TK
        Ident       ' plain identifier or keyword
        QIdent      ' [name] or "name"
        Str         ' 'text' or N'text'
        Num
        Var         ' @name
        SysVar      ' @@name
        Op
        Bin         ' 0x1234
        EOF
    End Enum

    Friend Class Token
        Public Kind As TK
        Public Text As String
        Public Pos As Integer
        Public EndPos As Integer

        Public Function IsKw(ByVal word As String) As Boolean
            Return Kind = TK.Ident AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function IsOp(ByVal op As String) As Boolean
            Return Kind = TK.Op AndAlso Text = op
        End Function

        Public ReadOnly Property IsName As Boolean
            Get
                Return Kind = TK.Ident OrElse Kind = TK.QIdent
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Kind.ToString() & ":" & Text
        End Function
    End Class

    Friend Class SqlError
        Inherits Exception
        Public Number As Integer
        Public Severity As Integer
        Public State As Integer

        Public Sub New(ByVal message As String, Optional ByVal number As Integer = 50000, Optional ByVal severity As Integer = 16, Optional ByVal state As Integer = 1)
            MyBase.New(message)
            Me.Number = number
            Me.Severity = severity
            Me.State = state
        End Sub
    End Class

    Friend Module Lexer
        Private Function IsIdentStart(ByVal c As Char) As Boolean
            Return Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c
        End Function

        Private Function IsIdentPart(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c OrElse c = "@"c
        End Function

        Public Function Tokenize(ByVal s As String) As List(Of Token)
            Dim list As New List(Of Token)
            Dim i = 0
            Dim n = s.Length
            While True
                ' white space and comments
                While i < n
                    If Char.IsWhiteSpace(s(i)) Then
                        i += 1
                    ElseIf s(i) = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                        While i < n AndAlso s(i) <> vbLf(0)
                            i += 1
                        End While
                    ElseIf s(i) = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                        Dim depth = 1
                        i += 2
                        While i < n AndAlso depth > 0
                            If s(i) = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                                depth += 1 : i += 2
                            ElseIf s(i) = "*"c AndAlso i + 1 < n AndAlso s(i + 1) = "/"c Then
                                depth -= 1 : i += 2
                            Else
                                i += 1
                            End If
                        End While
                    Else
                        Exit While
                    End If
                End While
                Dim t As New Token With {.Pos = i}
                If i >= n Then
                    t.Kind = TK.EOF : t.Text = "" : t.EndPos = n
                    list.Add(t)
                    Exit While
                End If
                Dim c = s(i)
                ' The N prefix is dropped, so N'..' gives the same Str token as '..'. SQL Server
                ' instead types N'..' as nvarchar and '..' as varchar.
                If (c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c Then
                    i += 1
                    c = "'"c
                End If
                If c = "'"c Then
                    Dim sb As New StringBuilder
                    i += 1
                    While True
                        If i >= n Then Throw New SqlError("Unclosed quotation mark after the character string '" & sb.ToString() & "'.", 105, 15)
                        If s(i) = "'"c Then
                            If i + 1 < n AndAlso s(i + 1) = "'"c Then
                                sb.Append("'"c) : i += 2
                            Else
                                i += 1 : Exit While
                            End If
                        Else
                            sb.Append(s(i)) : i += 1
                        End If
                    End While
                    t.Kind = TK.Str : t.Text = sb.ToString()
                ElseIf c = "["c OrElse c = """"c OrElse c = "`"c Then
                    ' back-quotes: the names the stand-in gives SQLite (Parser.Q) and reads back from its table definitions
                    Dim close = If(c = "["c, "]"c, c)
                    Dim sb As New StringBuilder
                    i += 1
                    While True
                        If i >= n Then Throw New SqlError("Unclosed quotation mark before the identifier '" & sb.ToString() & "'.", 105, 15)
                        If s(i) = close Then
                            If i + 1 < n AndAlso s(i + 1) = close Then
                                sb.Append(close) : i += 2
                            Else
                                i += 1 : Exit While
                            End If
                        Else
                            sb.Append(s(i)) : i += 1
                        End If
                    End While
                    ' Double-quoted text always becomes an identifier here. SQL Server reads it as
                    ' a string literal when QUOTED_IDENTIFIER is OFF.
                    t.Kind = TK.QIdent : t.Text = sb.ToString()
                ElseIf c = "@"c Then
                    Dim st = i
                    Dim sys = i + 1 < n AndAlso s(i + 1) = "@"c
                    i += If(sys, 2, 1)
                    While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "#"c OrElse s(i) = "$"c OrElse s(i) = "@"c)
                        i += 1
                    End While
                    t.Kind = If(sys, TK.SysVar, TK.Var) : t.Text = s.Substring(st, i - st)
                ElseIf c = "0"c AndAlso i + 1 < n AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
                    Dim st = i + 2
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(s(i))
                        i += 1
                    End While
                    t.Kind = TK.Bin : t.Text = s.Substring(st, i - st)
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                    Dim st = i
                    While i < n AndAlso Char.IsDigit(s(i))
                        i += 1
                    End While
                    If i < n AndAlso s(i) = "."c Then
                        i += 1
                        While i < n AndAlso Char.IsDigit(s(i))
                            i += 1
                        End While
                    End If
                    If i < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse ((s(i + 1) = "+"c OrElse s(i + 1) = "-"c) AndAlso i + 2 < n AndAlso Char.IsDigit(s(i + 2)))) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(s(i))
                            i += 1
                        End While
                    End If
                    t.Kind = TK.Num : t.Text = s.Substring(st, i - st)
                    If t.Text.EndsWith(".") Then t.Text &= "0"
                    If t.Text.StartsWith(".") Then t.Text = "0" & t.Text
                ElseIf IsIdentStart(c) Then
                    Dim st = i
                    i += 1
                    While i < n AndAlso IsIdentPart(s(i))
                        i += 1
                    End While
                    t.Kind = TK.Ident : t.Text = s.Substring(st, i - st)
                Else
                    t.Kind = TK.Op
                    Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                    Select Case two
                        ' Only these pairs are joined into one token. SQL Server also has the
                        ' compound operators %=, &=, |= and ^=, which come out here as two
                        ' separate tokens.
                        Case "<>", "!=", "<=", ">=", "!<", "!>", "+=", "-=", "*=", "/=", "||", "::"
                            t.Text = two : i += 2
                        Case Else
                            t.Text = c.ToString() : i += 1
                    End Select
                End If
                t.EndPos = i
                list.Add(t)
            End While
            Return list
        End Function

        ''' <summary>Splits a script into batches at lines that hold only GO.</summary>
        Public Function SplitGo(ByVal s As String) As List(Of String)
            Dim batches As New List(Of String)
            Dim sb As New StringBuilder
            For Each line In s.Split(vbLf(0))
                Dim t = line.Trim()
                ' A count after GO is accepted, but the batch is kept once. SQL Server's client
                ' tools run the batch that many times.
                If t.Equals("go", StringComparison.OrdinalIgnoreCase) OrElse t.StartsWith("go ", StringComparison.OrdinalIgnoreCase) AndAlso t.Substring(3).Trim().All(AddressOf Char.IsDigit) Then
                    If sb.ToString().Trim() <> "" Then batches.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(line).Append(vbLf)
                End If
            Next
            If sb.ToString().Trim() <> "" Then batches.Add(sb.ToString())
            Return batches
        End Function
    End Module

End Namespace
