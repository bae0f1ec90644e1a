' Compiles and runs scripts stored in t_script through VBAEngineBase while ScriptEnable is set.
' CompileScript loads the FClass -1 script and calls its Active method. RunScript wraps the script
' for one class and event in a generated Sub and calls it.
Imports Microsoft.VisualBasic.Vsa

Module modEventHandler

    ''' <summary>
    ''' While this is False, both methods return at once and CompileScript reports success.
    ''' </summary>
    Public ScriptEnable As Boolean

    Public Function CompileScript() As Boolean
        Dim result As Boolean = True
        If Not ScriptEnable Then Return True

        Dim engine As New VBAEngineBase
        Dim ScriptCode As String = m_Cnn.GetSingleValue("Select FScript from t_script Where FClass=-1 And FEventName=''")
        If ScriptCode <> "" Then
            ' Every call compiles a new engine, so the stored code is added each time.
            engine.AddSourceCode("ModDynScript", ScriptCode)

            If engine.CompileAndRun Then
                engine.RunScriptMethod("Active")
            Else
                result = False
            End If

        End If
        engine = Nothing
        Return result
    End Function

    Public Sub RunScript(ByVal ScriptClass As Short, ByVal EventName As String)
        If Not ScriptEnable Then Exit Sub
        Dim ScriptCode As String = m_Cnn.GetSingleValue("Select FScript from t_script Where FClass=" & ScriptClass & " And FEventName='" & Replace(EventName, "'", "''") & "'")
        If ScriptCode <> "" Then
            ' For class 3 and event "Before Save" this generates Public Sub m_3_Before_Save(). The
            ' call below must build the same name.
            ScriptCode = "Public Sub m_" & ScriptClass & "_" & Replace(EventName, " ", "_") & "()" & vbNewLine & ScriptCode & vbNewLine & "End Sub"

            Dim engine As New VBAEngineBase
            engine.AddSourceCode("Module1", ScriptCode)
            If engine.CompileAndRun Then
                engine.RunScriptMethod("m_" & ScriptClass & "_" & Replace(EventName, " ", "_"))
            End If
            engine.Close()
            engine = Nothing
        End If
    End Sub

End Module
