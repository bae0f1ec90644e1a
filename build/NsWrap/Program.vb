' Build tool (not part of the programs): reads a list file of lines "namespace|source|target" and writes
' each source to target as
'   <Option/Imports lines of the source>
'   Namespace Global.<namespace>
'   #ExternalSource("<source>", <line>) ... #End ExternalSource
'   End Namespace
' so that the compiler reports errors at the original file and line. A target is only rewritten when its text changes.
Imports System.IO
Imports System.Text

Module Program

    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: NsWrap <list file>")
            Return 2
        End If
        For Each entry In File.ReadAllLines(args(0))
            If entry.Trim() = "" Then Continue For
            Dim parts = entry.Split("|"c)
            Dim text = Wrap(parts(0), parts(1), File.ReadAllLines(parts(1)))
            Directory.CreateDirectory(Path.GetDirectoryName(parts(2)))
            If Not File.Exists(parts(2)) OrElse File.ReadAllText(parts(2)) <> text Then
                File.WriteAllText(parts(2), text, New UTF8Encoding(True))
            End If
        Next
        Return 0
    End Function

    Function IsHeader(line As String, continued As Boolean) As Boolean
        Dim t = line.Trim()
        If continued OrElse t = "" OrElse t.StartsWith("'") Then Return True
        Dim lower = t.ToLowerInvariant()
        Return lower.StartsWith("option ") OrElse lower.StartsWith("imports ") OrElse lower.StartsWith("rem ")
    End Function

    Function Wrap(ns As String, source As String, lines As String()) As String
        Dim sb As New StringBuilder()
        Dim i = 0
        Dim continued = False
        While i < lines.Length
            If lines(i).Trim().ToLowerInvariant().StartsWith("#region") Then
                ' a region that holds only Option/Imports lines stays in the header
                Dim e = i + 1
                While e < lines.Length AndAlso IsHeader(lines(e), False)
                    e += 1
                End While
                If e >= lines.Length OrElse Not lines(e).Trim().ToLowerInvariant().StartsWith("#end region") Then Exit While
                For k = i To e
                    sb.AppendLine(lines(k))
                Next
                i = e + 1
                Continue While
            End If
            If Not IsHeader(lines(i), continued) Then Exit While
            continued = lines(i).TrimEnd().EndsWith(" _")
            sb.AppendLine(lines(i))
            i += 1
        End While
        sb.AppendLine("Namespace Global." & ns)
        sb.AppendLine("#ExternalSource(""" & source & """, " & (i + 1) & ")")
        For j = i To lines.Length - 1
            sb.AppendLine(lines(j))
        Next
        sb.AppendLine("#End ExternalSource")
        sb.AppendLine("End Namespace")
        Return sb.ToString()
    End Function

End Module
