' Rebuilds the compiled event scripts for the Win and Web runtimes from the designer's script
' tables. Each event defined in t_script_hlp is read with its saved script, and its FClass decides
' where it goes: classes 0 to 6 go to a Win buffer and classes 10 to 16 to a Web buffer. Global
' rows are appended as raw module-level code, and other events become a generated Private Sub with
' a Handles clause. Bill and base-entry events also pull per-object scripts from t_script_obj and
' nest them in Select Case blocks. Boolean flags record which handler categories produced a Sub,
' so the final header declares only the WithEvents fields those Handles clauses need. Old compiled
' rows are deleted first, and the two buffers are saved as FClass -1 and -2.
Imports Easy.Win.EasyFC

Partial Module ModData
    '重新生成脚本
    Public Sub BuildAndSaveScript()
        ' Removes every compiled row (FClass below zero) before rebuilding, so after this method
        ' the Win (-1) and Web (-2) outputs each exist as one freshly inserted row. The source
        ' query filters on FClass>=0, so generated rows are never read back as input.
        Cnn.Execute("Delete from t_script Where FClass<0")
        '创建Form脚本
        Dim tblEvent As DataTable
        Dim rowEvent As DataRow

        ' Each flag becomes true only when a generated Sub in its category has a Handles clause on
        ' a WithEvents field. The header built after the loop declares just the flagged fields,
        ' because a Handles clause on an undeclared field would not compile. The first six flags
        ' feed the Win buffer and the Web ones feed the Web buffer.
        Dim inUserEven As Boolean
        Dim inBaseEven As Boolean
        Dim inBillEven As Boolean
        Dim inReportEven As Boolean
        Dim inWhereEven As Boolean
        Dim inMenuEven As Boolean
        Dim inWebUserEven As Boolean
        Dim inWebBaseEven As Boolean
        Dim inWebBillEven As Boolean
        Dim inWebReportEven As Boolean
        Dim inWebWhereEven As Boolean
        Dim inWebMenuEven As Boolean


        ' Two independent outputs: classes 0 to 6 append to the Win buffer and classes 10 to 16
        ' append to the Web buffer. Any other FClass value matches no Case and contributes
        ' nothing.
        Dim strWinFormScript As String = ""
        Dim strWebFormScript As String = ""

        ' The left join from the help table keeps every defined event even when no script was
        ' saved. IsNull turns a missing script into an empty string, so the Trim checks below
        ' compare against "" rather than DBNull. Ordering by FClass then FIndex fixes the order in
        ' which globals and handlers appear in the generated code.
        tblEvent = Cnn.GetDataTable( _
            "Select a.FClass,a.FEventName,a.FEventPara,IsNull(b.FScript,'') as FScript " & _
            "from t_script_hlp a left outer join t_script b on a.FClass=b.FClass and a.FEventName=b.FEventName " & _
            "Where a.FClass>=0 order by a.FClass,a.FIndex")

        For Each rowEvent In tblEvent.Rows
            ' FClass selects the target runtime and event category. Within each category, Global
            ' rows are copied verbatim, while named events become a Sub wrapped around the saved
            ' script.
            Select Case rowEvent("FClass")
                Case 0
                    Select Case rowEvent("FEventName")
                        Case "Global"
                            ' Trim makes a whitespace-only script count as empty, so such rows add
                            ' nothing to the output.
                            If Trim(rowEvent("FScript")) <> "" Then
                                strWinFormScript &= vbCrLf & rowEvent("FScript")
                            End If
                        ' Rows named Application Start or Application Exit are matched here with
                        ' an empty body, so their scripts never reach the Win buffer and no
                        ' handler is generated for them.
                        Case "Application Start", "Application Exit"

                        Case Else
                            If Trim(rowEvent("FScript")) <> "" Then
                                ' FEventName holds an event signature, and p is the position of
                                ' its last space, which sits just before the final parameter's
                                ' type name. For a name such as AfterLoad(ByVal e As LoadArgs),
                                ' Left(name,p) is "AfterLoad(ByVal e As " and the tail "LoadArgs)"
                                ' becomes Easy.Win.EasyUser.EventHandler.LoadArgs). The text
                                ' before "(" gives Handles UserEvent.AfterLoad. A name with no
                                ' space gives p = 0, so the whole name is qualified. A name with
                                ' no "(" hands Left a length of -1, which throws.
                                Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                                ' The saved script is placed verbatim between the generated
                                ' signature and End Sub, so it must consist of statements valid
                                ' inside a Sub body.
                                strWinFormScript &= vbCrLf & _
                                                    "Private Sub UserEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.EasyUser.EventHandler." & _
                                                    Mid(rowEvent("FEventName"), p + 1) & " Handles UserEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                                    rowEvent("FScript") & vbCrLf & _
                                                    "End Sub"

                                ' Set only after a handler is emitted, so a user category whose
                                ' events all have blank scripts adds no UserEvent declaration to
                                ' the header.
                                inUserEven = True
                            End If
                    End Select
                ' Win bill events differ from the simple categories: a handler is also produced
                ' when the event has no script of its own but does have per-object scripts in
                ' t_script_obj.
                Case 1
                    'Form
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        ' Fetches the per-object scripts for this event, ordered by FParentID then
                        ' FObjectName. That order keeps rows for the same parent together and, for
                        ' column events, rows for the same grid prefix together. The grouping loop
                        ' below relies on it to open and close each Case block once. FEventPara
                        ' from the help row decides how objects are dispatched.
                        Dim tblObj As DataTable = Cnn.GetDataTable( _
                            "Select a.*,b.FEventPara from t_script_obj a inner join t_script_hlp b " & _
                            "on a.FClass=b.FClass And a.FEventName=b.FEventName " & _
                            "Where a.FClass=1 And a.FEventName='" & SQLEncode(rowEvent("FEventName")) & _
                            "' Order By a.FParentID,a.FObjectName")
                        ' Either source of code is enough to emit the Sub. With neither, nothing
                        ' is written for this event, and BillEvent is declared only if some other
                        ' event sets the flag.
                        If Trim(rowEvent("FScript")) <> "" OrElse tblObj.Rows.Count > 0 Then
                            inBillEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            ' Writes only the header here: the signature is built as for user
                            ' events but qualified with the MiriBex handler type. The body is
                            ' appended piece by piece below, and End Sub closes it at the end.
                            strWinFormScript &= vbCrLf & _
                                    "Private Sub BillEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.MiriBex.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & " Handles BillEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1)

                            ' The event-wide script comes first, before any template dispatch, so
                            ' it runs for every template.
                            If Trim(rowEvent("FScript")) <> "" Then
                                strWinFormScript &= vbCrLf & rowEvent("FScript")
                            End If

                            If tblObj.Rows.Count > 0 Then
                                ' These track the group currently open: the parent ID for the
                                ' outer Case and, for column events, the grid name for the middle
                                ' Case. An empty string means nothing is open yet.
                                Dim strOldParentID As String = ""
                                Dim strOldBillEvent As String = ""
                                Dim strOldColBillEvent As String = ""
                                ' Opens the outer dispatch on e.TemplateID, with each distinct
                                ' FParentID becoming one Case of it. This assignment also puts a
                                ' line break in front of the whole buffer, which only adds a blank
                                ' line to the generated code.
                                strWinFormScript = vbCrLf & strWinFormScript & vbCrLf & "Select Case e.TemplateID"
                                For Each ro As DataRow In tblObj.Rows
                                    ' A change of FParentID closes the previous parent's nested
                                    ' selects before opening the new Case. For the first row only
                                    ' the opening runs, because strOldParentID is still empty.
                                    If ro("FParentID") <> strOldParentID Then
                                        If strOldParentID <> "" Then
                                            ' Column events keep two selects open under a parent
                                            ' (on e.Name and on the column), so two End Select
                                            ' lines are needed; otherwise only the single inner
                                            ' select is closed. The first row's FEventPara is used
                                            ' because the query fixes FClass and FEventName. It
                                            ' therefore matches each row's value as long as the
                                            ' help table holds one entry per event.
                                            If tblObj.Rows(0)("FEventPara") = "Col" Then
                                                strWinFormScript &= vbCrLf & "End Select"
                                            End If
                                            strWinFormScript &= vbCrLf & "End Select"
                                        End If
                                        ' Parent IDs are emitted as quoted string literals, so a
                                        ' row with FParentID T1 yields Case "T1" compared against
                                        ' e.TemplateID.
                                        strWinFormScript &= vbCrLf & "Case """ & ro("FParentID") & """"
                                        ' An empty FEventPara means no inner dispatch, so object
                                        ' scripts sit directly under the template Case. "Col"
                                        ' first dispatches on the grid name through e.Name. Any
                                        ' other value names the member of e to switch on.
                                        If ro("FEventPara") <> "" Then
                                            If ro("FEventPara") = "Col" Then
                                                strWinFormScript &= vbCrLf & "Select Case e.Name"
                                                ' Reset so that the first column row under the new
                                                ' parent opens its grid Case without emitting an
                                                ' extra End Select. The parent change above has
                                                ' already closed the previous parent's grid select.
                                                strOldColBillEvent = ""
                                            Else
                                                strWinFormScript &= vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                        End If
                                        ' Remembered so that later rows with the same parent
                                        ' append inside the Case just opened.
                                        strOldParentID = ro("FParentID")
                                    End If
                                    ' Emits the per-object Case label. When FEventPara is empty no
                                    ' label is added, so all object scripts of that parent run one
                                    ' after another inside the template Case.
                                    If ro("FEventPara") <> "" Then
                                        If ro("FEventPara") = "Col" Then
                                            ' Column objects are named Grid.Column, and the part
                                            ' before the first dot is the grid. For FObjectName
                                            ' "Grid1.Qty", a new grid Grid1 closes the previous
                                            ' grid's column select, emits Case "Grid1" and opens
                                            ' Select Case e.Col. The label then becomes Case
                                            ' e.Grid.Cols.IndexOf("Qty"), which matches by the
                                            ' column's index in that grid. A name without a dot
                                            ' hands Left a length of -1, which throws.
                                            If strOldColBillEvent <> Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1) Then
                                                If strOldColBillEvent <> "" Then
                                                    strWinFormScript &= vbCrLf & "End Select"
                                                End If
                                                strOldColBillEvent = Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1)
                                                strWinFormScript &= vbCrLf & "Case """ & strOldColBillEvent & """" & vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                            strWinFormScript &= vbCrLf & "Case e.Grid.Cols.IndexOf(""" & Mid(ro("FObjectName"), InStr(ro("FObjectName"), ".") + 1) & """)"
                                        Else
                                            ' Non-column dispatch compares the e member named by
                                            ' FEventPara with the object name written as a string
                                            ' literal.
                                            strWinFormScript &= vbCrLf & "Case """ & ro("FObjectName") & """"
                                        End If
                                    End If

                                    ' Each object's script follows its label and is appended even
                                    ' when blank. A blank object row therefore yields a Case with
                                    ' no statements.
                                    strWinFormScript &= vbCrLf & ro("FScript")
                                Next
                                ' Closes in reverse order of opening: for Col events the column
                                ' select and then the e.Name select, for any other non-empty
                                ' FEventPara the single inner select, and finally the TemplateID
                                ' select.
                                If tblObj.Rows(0)("FEventPara") <> "" Then
                                    If tblObj.Rows(0)("FEventPara") = "Col" Then
                                        strWinFormScript &= vbCrLf & "End Select"
                                    End If
                                    strWinFormScript &= vbCrLf & "End Select"
                                End If
                                strWinFormScript &= vbCrLf & "End Select"
                            End If

                            tblObj.Dispose()
                            tblObj = Nothing
                            ' End Sub closes the handler after the event script and all object
                            ' dispatch blocks, whether or not any objects were found.
                            strWinFormScript &= vbCrLf & "End Sub"
                        End If
                    End If
                 
                ' Win base-entry events follow the bill assembly step for step. The differences
                ' are that the handler binds to BaseEvent with the EasyBase handler type, and the
                ' outer dispatch is on e.ItemClassID instead of e.TemplateID.
                Case 2
                    'Base Entry
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        ' Same query shape as for bill events but restricted to class 2; its
                        ' FParentID groups become the ItemClassID cases.
                        Dim tblObj As DataTable = Cnn.GetDataTable( _
                            "Select a.*,b.FEventPara from t_script_obj a inner join t_script_hlp b " & _
                            "on a.FClass=b.FClass And a.FEventName=b.FEventName " & _
                            "Where a.FClass=2 And a.FEventName='" & SQLEncode(rowEvent("FEventName")) & _
                            "' Order By a.FParentID,a.FObjectName")
                        If Trim(rowEvent("FScript")) <> "" OrElse tblObj.Rows.Count > 0 Then
                            inBaseEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWinFormScript &= vbCrLf & _
                                    "Private Sub BaseEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.EasyBase.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & " Handles BaseEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1)

                            If Trim(rowEvent("FScript")) <> "" Then
                                strWinFormScript &= vbCrLf & rowEvent("FScript")
                            End If

                            If tblObj.Rows.Count > 0 Then
                                Dim strOldParentID As String = ""
                                Dim strOldBillEvent As String = ""
                                Dim strOldColBillEvent As String = ""
                                ' Opens the item-class dispatch. Parent IDs are again emitted as
                                ' string literals, and the inner nesting and closing below repeat
                                ' the bill logic unchanged.
                                strWinFormScript = vbCrLf & strWinFormScript & vbCrLf & "Select Case e.ItemClassID"
                                For Each ro As DataRow In tblObj.Rows
                                    If ro("FParentID") <> strOldParentID Then
                                        If strOldParentID <> "" Then
                                            If tblObj.Rows(0)("FEventPara") = "Col" Then
                                                strWinFormScript &= vbCrLf & "End Select"
                                            End If
                                            strWinFormScript &= vbCrLf & "End Select"
                                        End If
                                        strWinFormScript &= vbCrLf & "Case """ & ro("FParentID") & """"
                                        If ro("FEventPara") <> "" Then
                                            If ro("FEventPara") = "Col" Then
                                                strWinFormScript &= vbCrLf & "Select Case e.Name"
                                                strOldColBillEvent = ""
                                            Else
                                                strWinFormScript &= vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                        End If
                                        strOldParentID = ro("FParentID")
                                    End If
                                    If ro("FEventPara") <> "" Then
                                        If ro("FEventPara") = "Col" Then
                                            If strOldColBillEvent <> Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1) Then
                                                If strOldColBillEvent <> "" Then
                                                    strWinFormScript &= vbCrLf & "End Select"
                                                End If
                                                strOldColBillEvent = Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1)
                                                strWinFormScript &= vbCrLf & "Case """ & strOldColBillEvent & """" & vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                            strWinFormScript &= vbCrLf & "Case e.Grid.Cols.IndexOf(""" & Mid(ro("FObjectName"), InStr(ro("FObjectName"), ".") + 1) & """)"
                                        Else
                                            strWinFormScript &= vbCrLf & "Case """ & ro("FObjectName") & """"
                                        End If
                                    End If

                                    strWinFormScript &= vbCrLf & ro("FScript")
                                Next
                                If tblObj.Rows(0)("FEventPara") <> "" Then
                                    If tblObj.Rows(0)("FEventPara") = "Col" Then
                                        strWinFormScript &= vbCrLf & "End Select"
                                    End If
                                    strWinFormScript &= vbCrLf & "End Select"
                                End If
                                strWinFormScript &= vbCrLf & "End Select"
                            End If

                            tblObj.Dispose()
                            tblObj = Nothing
                            strWinFormScript &= vbCrLf & "End Sub"
                        End If
                    End If

                ' Win report events produce a handler only when the event has its own non-blank
                ' script. There is no per-object table for this category, so the whole Sub is
                ' emitted in one concatenation.
                Case 3
                    'Report
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inReportEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWinFormScript &= vbCrLf & _
                                    "Private Sub ReportEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.EasyReport.EventHandler." & _
                                    Mid(rowEvent("FEventName"), p + 1) & " Handles ReportEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                ' Where events use the same single-piece handler as reports, bound to WhereEvent
                ' and qualified with the EasyWhere handler type.
                Case 4
                    'Where
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inWhereEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWinFormScript &= vbCrLf & _
                                    "Private Sub WhereEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.EasyWhere.EventHandler." & _
                                    Mid(rowEvent("FEventName"), p + 1) & " Handles WhereEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                ' Menu events also use the single-piece form, bound to MenuEvent, with argument
                ' types qualified by the MainMenu handler type.
                Case 5
                    '菜单
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inMenuEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWinFormScript &= vbCrLf & _
                                    "Private Sub MenuEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Win.MainMenu.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & _
                                    " Handles MenuEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                ' UDF rows become a parameterless Sub named UDF_ plus FEventName, so that name
                ' must form a valid identifier. They bind to no event, so no flag is set.
                Case 6
                    'UDF
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWinFormScript &= vbCrLf & _
                                            "Private Sub UDF_" & rowEvent("FEventName") & "()" & vbCrLf & _
                                            rowEvent("FScript") & vbCrLf & _
                                            "End Sub"
                        End If
                    End If

                ' Web user events mirror class 0, but they write to the Web buffer and qualify
                ' argument types with Easy.Web.EasyUser.EventHandler; the lifecycle names are
                ' again skipped.
                Case 10
                    Select Case rowEvent("FEventName")
                        Case "Global"
                            If Trim(rowEvent("FScript")) <> "" Then
                                strWebFormScript &= vbCrLf & rowEvent("FScript")
                            End If
                        Case "Application Start", "Application Exit"

                        Case Else
                            If Trim(rowEvent("FScript")) <> "" Then
                                Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                                strWebFormScript &= vbCrLf & _
                                                    "Private Sub UserEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.EasyUser.EventHandler." & _
                                                    Mid(rowEvent("FEventName"), p + 1) & " Handles UserEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                                    rowEvent("FScript") & vbCrLf & _
                                                    "End Sub"

                                inWebUserEven = True
                            End If
                    End Select
                ' Web bill events repeat the class 1 assembly against the Web buffer, using the
                ' Easy.Web.MiriBex handler type and class 11 objects from t_script_obj.
                Case 11
                    'Form
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        Dim tblObj As DataTable = Cnn.GetDataTable( _
                            "Select a.*,b.FEventPara from t_script_obj a inner join t_script_hlp b " & _
                            "on a.FClass=b.FClass And a.FEventName=b.FEventName " & _
                            "Where a.FClass=11 And a.FEventName='" & SQLEncode(rowEvent("FEventName")) & _
                            "' Order By a.FParentID,a.FObjectName")
                        If Trim(rowEvent("FScript")) <> "" OrElse tblObj.Rows.Count > 0 Then
                            inWebBillEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWebFormScript &= vbCrLf & _
                                    "Private Sub BillEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.MiriBex.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & " Handles BillEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1)

                            If Trim(rowEvent("FScript")) <> "" Then
                                strWebFormScript &= vbCrLf & rowEvent("FScript")
                            End If

                            If tblObj.Rows.Count > 0 Then
                                Dim strOldParentID As String = ""
                                Dim strOldBillEvent As String = ""
                                Dim strOldColBillEvent As String = ""
                                ' As for Win bills, this opens the TemplateID dispatch and puts a
                                ' line break in front of the Web buffer.
                                strWebFormScript = vbCrLf & strWebFormScript & vbCrLf & "Select Case e.TemplateID"
                                For Each ro As DataRow In tblObj.Rows
                                    If ro("FParentID") <> strOldParentID Then
                                        If strOldParentID <> "" Then
                                            If tblObj.Rows(0)("FEventPara") = "Col" Then
                                                strWebFormScript &= vbCrLf & "End Select"
                                            End If
                                            strWebFormScript &= vbCrLf & "End Select"
                                        End If
                                        strWebFormScript &= vbCrLf & "Case """ & ro("FParentID") & """"
                                        If ro("FEventPara") <> "" Then
                                            If ro("FEventPara") = "Col" Then
                                                strWebFormScript &= vbCrLf & "Select Case e.Name"
                                                strOldColBillEvent = ""
                                            Else
                                                strWebFormScript &= vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                        End If
                                        strOldParentID = ro("FParentID")
                                    End If
                                    If ro("FEventPara") <> "" Then
                                        If ro("FEventPara") = "Col" Then
                                            If strOldColBillEvent <> Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1) Then
                                                If strOldColBillEvent <> "" Then
                                                    strWebFormScript &= vbCrLf & "End Select"
                                                End If
                                                strOldColBillEvent = Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1)
                                                strWebFormScript &= vbCrLf & "Case """ & strOldColBillEvent & """" & vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                            strWebFormScript &= vbCrLf & "Case e.Grid.Cols.IndexOf(""" & Mid(ro("FObjectName"), InStr(ro("FObjectName"), ".") + 1) & """)"
                                        Else
                                            strWebFormScript &= vbCrLf & "Case """ & ro("FObjectName") & """"
                                        End If
                                    End If

                                    strWebFormScript &= vbCrLf & ro("FScript")
                                Next
                                If tblObj.Rows(0)("FEventPara") <> "" Then
                                    If tblObj.Rows(0)("FEventPara") = "Col" Then
                                        strWebFormScript &= vbCrLf & "End Select"
                                    End If
                                    strWebFormScript &= vbCrLf & "End Select"
                                End If
                                strWebFormScript &= vbCrLf & "End Select"
                            End If

                            tblObj.Dispose()
                            tblObj = Nothing
                            strWebFormScript &= vbCrLf & "End Sub"
                        End If
                    End If

                ' Web base-entry events repeat the class 2 assembly, reading class 12 objects and
                ' dispatching on e.ItemClassID.
                Case 12
                    'Base Entry
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        Dim tblObj As DataTable = Cnn.GetDataTable( _
                            "Select a.*,b.FEventPara from t_script_obj a inner join t_script_hlp b " & _
                            "on a.FClass=b.FClass And a.FEventName=b.FEventName " & _
                            "Where a.FClass=12 And a.FEventName='" & SQLEncode(rowEvent("FEventName")) & _
                            "' Order By a.FParentID,a.FObjectName")
                        If Trim(rowEvent("FScript")) <> "" OrElse tblObj.Rows.Count > 0 Then
                            inWebBaseEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWebFormScript &= vbCrLf & _
                                    "Private Sub BaseEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.EasyBase.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & " Handles BaseEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1)

                            If Trim(rowEvent("FScript")) <> "" Then
                                strWebFormScript &= vbCrLf & rowEvent("FScript")
                            End If

                            If tblObj.Rows.Count > 0 Then
                                Dim strOldParentID As String = ""
                                Dim strOldBillEvent As String = ""
                                Dim strOldColBillEvent As String = ""
                                strWebFormScript = vbCrLf & strWebFormScript & vbCrLf & "Select Case e.ItemClassID"
                                For Each ro As DataRow In tblObj.Rows
                                    If ro("FParentID") <> strOldParentID Then
                                        If strOldParentID <> "" Then
                                            If tblObj.Rows(0)("FEventPara") = "Col" Then
                                                strWebFormScript &= vbCrLf & "End Select"
                                            End If
                                            strWebFormScript &= vbCrLf & "End Select"
                                        End If
                                        strWebFormScript &= vbCrLf & "Case """ & ro("FParentID") & """"
                                        If ro("FEventPara") <> "" Then
                                            If ro("FEventPara") = "Col" Then
                                                strWebFormScript &= vbCrLf & "Select Case e.Name"
                                                strOldColBillEvent = ""
                                            Else
                                                strWebFormScript &= vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                        End If
                                        strOldParentID = ro("FParentID")
                                    End If
                                    If ro("FEventPara") <> "" Then
                                        If ro("FEventPara") = "Col" Then
                                            If strOldColBillEvent <> Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1) Then
                                                If strOldColBillEvent <> "" Then
                                                    strWebFormScript &= vbCrLf & "End Select"
                                                End If
                                                strOldColBillEvent = Left(ro("FObjectName"), InStr(ro("FObjectName"), ".") - 1)
                                                strWebFormScript &= vbCrLf & "Case """ & strOldColBillEvent & """" & vbCrLf & "Select Case e." & ro("FEventPara")
                                            End If
                                            strWebFormScript &= vbCrLf & "Case e.Grid.Cols.IndexOf(""" & Mid(ro("FObjectName"), InStr(ro("FObjectName"), ".") + 1) & """)"
                                        Else
                                            strWebFormScript &= vbCrLf & "Case """ & ro("FObjectName") & """"
                                        End If
                                    End If

                                    strWebFormScript &= vbCrLf & ro("FScript")
                                Next
                                If tblObj.Rows(0)("FEventPara") <> "" Then
                                    If tblObj.Rows(0)("FEventPara") = "Col" Then
                                        strWebFormScript &= vbCrLf & "End Select"
                                    End If
                                    strWebFormScript &= vbCrLf & "End Select"
                                End If
                                strWebFormScript &= vbCrLf & "End Select"
                            End If

                            tblObj.Dispose()
                            tblObj = Nothing
                            strWebFormScript &= vbCrLf & "End Sub"
                        End If
                    End If

                ' Web reports, where events and menus (classes 13 to 15) follow the Win
                ' single-piece pattern with Easy.Web handler types and their own Web flags.
                Case 13
                    'Report
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inWebReportEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWebFormScript &= vbCrLf & _
                                    "Private Sub ReportEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.EasyReport.EventHandler." & _
                                    Mid(rowEvent("FEventName"), p + 1) & " Handles ReportEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                Case 14
                    'Where
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inWebWhereEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWebFormScript &= vbCrLf & _
                                    "Private Sub WhereEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.EasyWhere.EventHandler." & _
                                    Mid(rowEvent("FEventName"), p + 1) & " Handles WhereEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                Case 15
                    '菜单
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            inWebMenuEven = True
                            Dim p As Integer = InStrRev(rowEvent("FEventName"), " ", , CompareMethod.Binary)
                            strWebFormScript &= vbCrLf & _
                                    "Private Sub MenuEvent_" & Left(rowEvent("FEventName"), p) & "Easy.Web.MainMenu.EventHandler." & Mid(rowEvent("FEventName"), p + 1) & _
                                    " Handles MenuEvent." & Left(rowEvent("FEventName"), InStr(rowEvent("FEventName"), "(") - 1) & vbCrLf & _
                                    rowEvent("FScript") & vbCrLf & _
                                    "End Sub"
                        End If
                    End If
                ' Web UDFs mirror class 6, becoming parameterless UDF_ Subs that set no flag.
                Case 16
                    'UDF
                    If rowEvent("FEventName") = "Global" Then
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & rowEvent("FScript")
                        End If
                    Else
                        If Trim(rowEvent("FScript")) <> "" Then
                            strWebFormScript &= vbCrLf & _
                                            "Private Sub UDF_" & rowEvent("FEventName") & "()" & vbCrLf & _
                                            rowEvent("FScript") & vbCrLf & _
                                            "End Sub"
                        End If
                    End If
            End Select
        Next

        tblEvent.Dispose()
        tblEvent = Nothing


        ' The header is added only to a non-empty buffer. Active is emitted as an empty public
        ' Sub, followed by one WithEvents field per flagged category. Each field is initialised
        ' from the matching handler object so its Handles clauses have a source. IIf evaluates
        ' both branches, which has no effect here because both are plain strings.
        If strWinFormScript <> "" Then
            strWinFormScript = "Public Sub Active()" & vbCrLf & _
                               "End Sub" & vbCrLf & _
                                IIf(inUserEven, "Dim WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler" & vbCrLf, "") & _
                                IIf(inBaseEven, "Dim WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler" & vbCrLf, "") & _
                                IIf(inBillEven, "Dim WithEvents BillEvent As Easy.Win.MiriBex.EventHandler = MiriBex.EventHandler" & vbCrLf, "") & _
                                IIf(inReportEven, "Dim WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = EasyReport.EventHandler" & vbCrLf, "") & _
                                IIf(inWhereEven, "Dim WithEvents WhereEvent As Easy.Win.EasyWhere.EventHandler = EasyWhere.EventHandler" & vbCrLf, "") & _
                                IIf(inMenuEven, "Dim WithEvents MenuEvent As Easy.Win.MainMenu.EventHandler = EasyMenu.EventHandler" & vbCrLf, "") & _
                                strWinFormScript
        End If

        '-------------------------------------------------
        '写入脚本
        Cnn.Execute("Insert Into t_script(FClass,FEventName,FScript)" & _
                    "Values(-1,'','" & SQLEncode(strWinFormScript) & "')")
        '-------------------------------------------------

        If strWebFormScript <> "" Then
            ' The Win result has just been stored as FClass -1 with an empty event name, and it is
            ' stored even when the buffer is empty. The Web buffer now gets the same header
            ' treatment, using Easy.Web handler types and the Web flags.
            strWebFormScript = "Public Sub Active()" & vbCrLf & _
                               "End Sub" & vbCrLf & _
                                IIf(inWebUserEven, "Dim WithEvents UserEvent As Easy.Web.EasyUser.EventHandler = EasyUser.EventHandler" & vbCrLf, "") & _
                                IIf(inWebBaseEven, "Dim WithEvents BaseEvent As Easy.Web.EasyBase.EventHandler = EasyBase.EventHandler" & vbCrLf, "") & _
                                IIf(inWebBillEven, "Dim WithEvents BillEvent As Easy.Web.MiriBex.EventHandler = MiriBex.EventHandler" & vbCrLf, "") & _
                                IIf(inWebReportEven, "Dim WithEvents ReportEvent As Easy.Web.EasyReport.EventHandler = EasyReport.EventHandler" & vbCrLf, "") & _
                                IIf(inWebWhereEven, "Dim WithEvents WhereEvent As Easy.Web.EasyWhere.EventHandler = EasyWhere.EventHandler" & vbCrLf, "") & _
                                IIf(inWebMenuEven, "Dim WithEvents MenuEvent As Easy.Web.MainMenu.EventHandler = EasyMenu.EventHandler" & vbCrLf, "") & _
                                strWebFormScript
        End If
        ' The Web output is stored as FClass -2 and is also inserted when empty, so both compiled
        ' rows exist after every rebuild. The script text goes through SQLEncode because it is
        ' embedded inside a quoted SQL literal.
        Cnn.Execute("Insert Into t_script(FClass,FEventName,FScript)" & _
                    "Values(-2,'','" & SQLEncode(strWebFormScript) & "')")
    End Sub

End Module
