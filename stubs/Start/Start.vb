' Stand-in for the updater program Start.exe (an outside program, not available here). EasyUser.UpdateOnLine starts it
' beside the program as "Start.exe Server <server> <user> <password> <folder>" (from Upgrade.ini). It updates
' nothing: it says what it is, reports the server, user and folder it was given (on its console and in Start.log
' beside itself), and ends.
Imports System.IO

Namespace StartStandIn
    Module Program
        Function Main(ByVal args As String()) As Integer
            Dim Given = Function(i As Integer) If(args.Length > i, args(i), "")
            ' An empty password leaves no argument of its own: the folder is the last one.
            Dim Report As String() = {
                "Start.exe: stand-in for the updater; nothing is downloaded or updated.",
                "Server: " & Given(1),
                "User: " & Given(2),
                "Folder: " & If(args.Length >= 4, args(args.Length - 1), "")}
            For Each Line In Report
                Console.WriteLine(Line)
            Next
            ' The program starts it as "<folder>\Start.exe"; under Mono that backslash is no separator.
            Dim Folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c))
            File.WriteAllLines(Path.Combine(Folder, "Start.log"), Report)
            Return 0
        End Function
    End Module
End Namespace
