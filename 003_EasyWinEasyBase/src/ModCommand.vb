' Holds the lookups the Command wrapper relies on. C1Command finds a command by name in the holder
' of one of the recognized form types, with BasicDataEditor resolved through its inner form.
' C1ToolBar first resolves that command, then scans the same form's toolbar links for the one
' bound to it. While scanning it counts positions into the shared Index field, which
' Command.ButtonIndex reads right after the call.
Imports C1.Win.C1Command

Module ModCommand
    ''' <summary>
    ''' Written only by C1ToolBar and shared by all callers. It holds the position reached by the
    ''' most recent scan and is valid only until the next C1ToolBar call.
    ''' </summary>
    Friend Index As Integer

    ''' <summary>
    ''' Returns the first command whose name matches case-insensitively, so with duplicate names the
    ''' earliest added wins. Nothing comes back for no match, for an unrecognized form type, or for
    ''' a BasicDataEditor whose inner form is Nothing or of another type.
    ''' </summary>
    Public Function C1Command(ByVal Form As Object, ByVal Name As String) As C1.Win.C1Command.C1Command
        If TypeOf Form Is BasicDataEditor Then
            ' Checks that the inner form exists before testing its type, so an editor without one
            ' falls through to Nothing.
            If Not CType(Form, BasicDataEditor)._BasicDataEditor Is Nothing Then
                If TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorForm Then
                    For Each Cmd As C1.Win.C1Command.C1Command In _
                        CType(CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorForm).C1CommandHolder1.Commands, ArrayList)
                        ' LCase on both sides makes the comparison ignore case, so a name passed
                        ' as "DELETE" finds a command named "Delete".
                        If LCase(Cmd.Name) = LCase(Name) Then
                            Return Cmd
                        End If
                    Next
                ElseIf TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorFreeForm Then
                    For Each Cmd As C1.Win.C1Command.C1Command In _
                        CType(CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorFreeForm).C1CommandHolder1.Commands, ArrayList)
                        If LCase(Cmd.Name) = LCase(Name) Then
                            Return Cmd
                        End If
                    Next
                End If
            End If
        ElseIf TypeOf Form Is BasicItemEditorForm Then
            For Each Cmd As C1.Win.C1Command.C1Command In _
                CType(CType(Form, BasicItemEditorForm).C1CommandHolder1.Commands, ArrayList)
                If LCase(Cmd.Name) = LCase(Name) Then
                    Return Cmd
                End If
            Next
        ElseIf TypeOf Form Is BasicItemEditorFreeForm Then
            For Each Cmd As C1.Win.C1Command.C1Command In _
                CType(CType(Form, BasicItemEditorFreeForm).C1CommandHolder1.Commands, ArrayList)
                If LCase(Cmd.Name) = LCase(Name) Then
                    Return Cmd
                End If
            Next
        ElseIf TypeOf Form Is BaseManagerForm Then
            For Each Cmd As C1.Win.C1Command.C1Command In _
                CType(CType(Form, BaseManagerForm).C1CommandHolder1.Commands, ArrayList)
                If LCase(Cmd.Name) = LCase(Name) Then
                    Return Cmd
                End If
            Next
        ElseIf TypeOf Form Is BasicItemManagerForm Then
            For Each Cmd As C1.Win.C1Command.C1Command In _
                CType(CType(Form, BasicItemManagerForm).C1CommandHolder1.Commands, ArrayList)
                If LCase(Cmd.Name) = LCase(Name) Then
                    Return Cmd
                End If
            Next
        ElseIf TypeOf Form Is frmBasicItemPublicSel Then
            For Each Cmd As C1.Win.C1Command.C1Command In _
                CType(CType(Form, frmBasicItemPublicSel).C1CommandHolder1.Commands, ArrayList)
                If LCase(Cmd.Name) = LCase(Name) Then
                    Return Cmd
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Matches links by reference to the command object, so a link found here is bound to exactly
    ''' the command that the name lookup returned. Index counts the links passed before the match.
    ''' </summary>
    Public Function C1ToolBar(ByVal Form As Object, ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        ' Sets the function's result to Nothing up front, so any path that leaves without a match
        ' returns Nothing.
        C1ToolBar = Nothing
        ' If the name is unknown this is Nothing, and the scan then compares each link's Command
        ' against Nothing.
        Dim C1Command As C1.Win.C1Command.C1Command = ModCommand.C1Command(Form, Name)
        ' Reset on every call so the count starts at the first link. For an unrecognized form type
        ' no loop runs and Index stays 0.
        Index = 0
        If TypeOf Form Is BasicDataEditor Then
            If TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorForm Then
                For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorForm).C1ToolBar1.CommandLinks, ArrayList)
                    If C1ToolBar0.Command Is C1Command Then
                        Return C1ToolBar0
                    End If
                    ' Increments only after a failed comparison, so on a match Index is the
                    ' zero-based position of the returned link.
                    Index = Index + 1
                Next
            ElseIf TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorFreeForm Then
                For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorFreeForm).C1ToolBar1.CommandLinks, ArrayList)
                    If C1ToolBar0.Command Is C1Command Then
                        Return C1ToolBar0
                    End If
                    Index = Index + 1
                Next
            End If
        ElseIf TypeOf Form Is BasicItemEditorForm Then
            For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(Form, BasicItemEditorForm).C1ToolBar1.CommandLinks, ArrayList)
                If C1ToolBar0.Command Is C1Command Then
                    Return C1ToolBar0
                End If
                Index = Index + 1
            Next
        ElseIf TypeOf Form Is BasicItemEditorFreeForm Then
            For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(Form, BasicItemEditorFreeForm).C1ToolBar1.CommandLinks, ArrayList)
                If C1ToolBar0.Command Is C1Command Then
                    Return C1ToolBar0
                End If
                Index = Index + 1
            Next
        ElseIf TypeOf Form Is BaseManagerForm Then
            For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(Form, BaseManagerForm).C1ToolBar1.CommandLinks, ArrayList)
                If C1ToolBar0.Command Is C1Command Then
                    Return C1ToolBar0
                End If
                Index = Index + 1
            Next
        ElseIf TypeOf Form Is BasicItemManagerForm Then
            For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(Form, BasicItemManagerForm).C1ToolBar1.CommandLinks, ArrayList)
                If C1ToolBar0.Command Is C1Command Then
                    Return C1ToolBar0
                End If
                Index = Index + 1
            Next
        ElseIf TypeOf Form Is frmBasicItemPublicSel Then
            ' Same reference scan for the public selection form; like every branch, it leaves
            ' Index at the link count when no link is bound to the command.
            For Each C1ToolBar0 As C1.Win.C1Command.C1CommandLink In CType(CType(Form, frmBasicItemPublicSel).C1ToolBar1.CommandLinks, ArrayList)
                If C1ToolBar0.Command Is C1Command Then
                    Return C1ToolBar0
                End If
                Index = Index + 1
            Next
        End If
    End Function
End Module
