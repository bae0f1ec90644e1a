Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

''' <summary>
''' The script engine of the application's start/exit and event scripts (t_script): the Visual Basic code added
''' with AddSourceCode (each piece the body of a module of that name) is compiled in memory with the Visual Basic
''' compiler (Microsoft.CodeAnalysis.VisualBasic) and its Subs are run by name. The objects added with
''' AddGlobalObject are fields of a module beside them, so the scripts use them by name (Cnn, EasyUser, …).
''' Before compiling, OnBeforeVBAEngineCompile lets the program add its objects.
''' </summary>
Public Class VBAEngineBase

    Public AppName As String = ""

    Private ReadOnly m_Globals As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Sources As New List(Of KeyValuePair(Of String, String))
    Private m_Assembly As [Assembly]
    Private m_ErrorText As String = ""

    Public Sub AddGlobalObject(ByVal Name As String, ByVal Obj As Object)
        m_Globals(Name) = Obj
    End Sub

    Public Sub AddSourceCode(ByVal ModuleName As String, ByVal Code As String)
        m_Sources.Add(New KeyValuePair(Of String, String)(ModuleName, Code))
        m_Assembly = Nothing
    End Sub

    '编译出错时的错误信息
    Public ReadOnly Property ErrorText() As String
        Get
            Return m_ErrorText
        End Get
    End Property

    ''' <summary>Compiles the added code (once) and sets the global objects; False, with a message, on compile errors.</summary>
    Public ReadOnly Property CompileAndRun() As Boolean
        Get
            If m_Assembly IsNot Nothing Then Return True
            Dim e As New EventHandler.OnBeforeVBAEngineCompileEventArgs
            e.Engine = Me
            m_EventHandler._BeforeVBAEngineCompile(e)

            Dim Imports_ As New System.Text.StringBuilder
            Dim Source As New System.Text.StringBuilder
            Source.AppendLine("Public Module EasyScriptGlobals")
            For Each g As KeyValuePair(Of String, Object) In m_Globals
                Source.AppendLine("    Public " & g.Key & " As " & GlobalTypeName(g.Value))
            Next
            Source.AppendLine("End Module")
            For Each s As KeyValuePair(Of String, String) In m_Sources
                Source.AppendLine("Public Module " & s.Key)
                For Each Line As String In Split(Replace(s.Value, vbCrLf, vbLf), vbLf)
                    If LCase(Trim(Line)).StartsWith("imports ") Then
                        Imports_.AppendLine(Trim(Line))
                    Else
                        Source.AppendLine(Line)
                    End If
                Next
                Source.AppendLine("End Module")
            Next

            Dim Options As New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, _
                globalImports:=GlobalImport.Parse("Microsoft.VisualBasic", "System", "System.Collections", "System.Collections.Generic", "System.Data", "System.Drawing", "System.Diagnostics", "System.Windows.Forms", "System.Linq"), _
                optionStrict:=OptionStrict.Off, optionInfer:=True, optionExplicit:=True)
            Dim Tree As SyntaxTree = VisualBasicSyntaxTree.ParseText(Imports_.ToString() & Source.ToString())
            Dim References As New List(Of MetadataReference)
            For Each a As [Assembly] In AppDomain.CurrentDomain.GetAssemblies()
                If Not a.IsDynamic AndAlso a.Location <> "" Then References.Add(MetadataReference.CreateFromFile(a.Location))
            Next
            Dim Compilation As VisualBasicCompilation = VisualBasicCompilation.Create("EasyScript" & Guid.NewGuid().ToString("N"), New SyntaxTree() {Tree}, References, Options)
            Using ms As New IO.MemoryStream
                Dim Result As Microsoft.CodeAnalysis.Emit.EmitResult = Compilation.Emit(ms)
                If Not Result.Success Then
                    m_ErrorText = Join(Result.Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error).Select(Function(d) d.ToString()).ToArray(), vbCrLf)
                    MsgBox("脚本编译错误：" & vbCrLf & m_ErrorText, MsgBoxStyle.Exclamation, IIf(AppName <> "", AppName, "提示"))
                    Return False
                End If
                m_Assembly = [Assembly].Load(ms.ToArray())
            End Using
            Dim GlobalsModule As System.Type = m_Assembly.GetType("EasyScriptGlobals")
            For Each g As KeyValuePair(Of String, Object) In m_Globals
                GlobalsModule.GetField(g.Key).SetValue(Nothing, g.Value)
            Next
            Return True
        End Get
    End Property

    '声明全局对象时使用的类型：公共类型用其全名，否则为 Object
    Private Function GlobalTypeName(ByVal Obj As Object) As String
        If Obj Is Nothing Then Return "Object"
        Dim t As System.Type = Obj.GetType()
        If Not (t.IsPublic OrElse t.IsNestedPublic) OrElse t.IsGenericType Then Return "Object"
        Return "Global." & t.FullName.Replace("+", ".")
    End Function

    ''' <summary>Runs the script Sub of that name (in any of the added modules); nothing when there is none.</summary>
    Public Sub RunScriptMethod(ByVal MethodName As String)
        If m_Assembly Is Nothing AndAlso Not CompileAndRun Then Exit Sub
        For Each t As System.Type In m_Assembly.GetTypes()
            Dim m As MethodInfo = t.GetMethod(MethodName, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase, Nothing, System.Type.EmptyTypes, Nothing)
            If m IsNot Nothing Then
                Try
                    m.Invoke(Nothing, Nothing)
                Catch ex As TargetInvocationException
                    MsgBox("脚本运行错误（" & MethodName & "）：" & ex.InnerException.Message, MsgBoxStyle.Exclamation, IIf(AppName <> "", AppName, "提示"))
                End Try
                Exit Sub
            End If
        Next
    End Sub

    Public Sub Close()
        m_Assembly = Nothing
        m_Sources.Clear()
        m_Globals.Clear()
    End Sub

End Class
