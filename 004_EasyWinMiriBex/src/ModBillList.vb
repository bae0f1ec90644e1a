' Removes columns named in template control tables from a SELECT statement's column list, and
' opens the bill manager center form. The two public RemoveImageColumns overloads each load a
' table of field names, one for a template and one for a single grid of a template. Both pass that
' table to the private overload, which edits the SQL text. BillMgrCenter shows the form modally,
' or non-modally under an MDI parent, a form, a panel or a tab host.
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex.DrawTemplate
Imports Easy.Win.EasyUser

Partial Module ModBillList

    ''' <summary>
    ''' Each field name is searched from the end of the text. A hit counts as a column only when it
    ''' follows a space or dot and is followed by a comma, or by a space that does not begin " As ",
    ''' so an alias source is left alone.
    ''' </summary>
    Private Function RemoveImageColumns(ByVal dt As DataTable, ByVal SourceString As String) As String
        Dim r As DataRow
        Dim nPos As Integer
        Dim i As Integer
        Dim c As Char
        If dt.Rows.Count > 0 Then

            For Each r In dt.Rows
                nPos = InStrRev(SourceString, r.Item("FFieldName"))
                Do While nPos > 0
                    ' A field named select would match the SELECT keyword itself, so it is never
                    ' stripped.
                    If LCase(r.Item("FFieldName")) <> "select" Then
                        If nPos > 0 Then
                            If Mid(SourceString, nPos - 1, 1) = " " Or Mid(SourceString, nPos - 1, 1) = "." Then
                                If (Mid(SourceString, nPos + Len(r.Item("FFieldName")), 1) = " " _
                                    AndAlso Mid(SourceString, nPos + Len(r.Item("FFieldName")), 4) <> " As ") _
                                    Or (Mid(SourceString, nPos + Len(r.Item("FFieldName")), 1) = ",") Then
                                    ' Walks back to the start of the column expression, stopping
                                    ' at a comma or plain space but stepping over " As ". For "x
                                    ' As FImg," the removal therefore includes x.
                                    For i = nPos - 1 To 1 Step -1
                                        c = Mid(SourceString, i, 1)
                                        If c = "," Then
                                            Exit For
                                        ElseIf c = " " Then
                                            If Mid(SourceString, i - 3, 4) = " As " Then
                                                i = i - 3
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Keeps the text up to i and drops the field plus its trailing
                                    ' comma. For example, "select a, FImg from t" becomes "select
                                    ' a,  from t", and the cleanup below repairs that.
                                    SourceString = Left(SourceString, i) & Mid(SourceString, nPos + Len(r.Item("FFieldName")) + IIf(Mid(SourceString, nPos + Len(r.Item("FFieldName")), 1) = ",", 1, 0))
                                End If
                            End If
                        End If
                    End If
                    ' Resumes searching backward from the last hit, so earlier occurrences are
                    ' also checked.
                    nPos = InStrRev(SourceString, r.Item("FFieldName"), nPos)
                Loop
            Next

            ' Removing the last column can leave a comma, possibly followed by spaces, before
            ' " from ", which is dropped here.
            nPos = InStrRev(LCase(SourceString), " from ")
            If nPos > 1 AndAlso Right(RTrim(Left(SourceString, nPos - 1)), 1) = "," Then
                SourceString = Left(SourceString, InStrRev(SourceString, ",", nPos - 1) - 1) & Mid(SourceString, nPos)
            End If


        End If


        Return SourceString
    End Function

    Public Function RemoveImageColumns(ByVal TemplateID As String, ByVal SourceString As String, Optional ByVal Cnn As EasyDBConnection = Nothing) As String
        If Cnn Is Nothing Then Cnn = CnnMain
        Dim dt As DataTable
        ' Uses image-control fields plus base-control fields of data type 7, and Cnn defaults to
        ' CnnMain. Quotes in the ID are doubled so it stays inside the SQL literal.
        dt = Cnn.GetDataTable("Select FFieldName from t_m_ctl_image Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName<>'' union all Select FFieldName from t_m_ctl_base Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName<>'' And FDataType=7")

        Dim str As String
        str = RemoveImageColumns(dt, SourceString)

        dt.Dispose()
        dt = Nothing

        Return str
    End Function

    Public Function RemoveImageColumns(ByVal TemplateID As String, ByVal GridID As Integer, ByVal SourceString As String) As String

        Dim dt As DataTable
        ' Only columns of field type 6 or 7 in the given grid are removed.
        dt = CnnMain.GetDataTable("Select FFieldName from t_m_ctl_gridcol Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FGridID=" & GridID & " And FFieldName<>'' And (FFieldType=6 Or FFieldType=7)")

        Dim str As String
        str = RemoveImageColumns(dt, SourceString)

        dt.Dispose()
        dt = Nothing

        Return str
    End Function

    Public Sub BillMgrCenter(ByVal Modal As FormShowConstants, ByVal Owner As Object, ByVal FormText As String)
        Dim f As frmBillManagerCenter
        f = New frmBillManagerCenter()
        f.Text = FormText
        If Modal = FormShowConstants.vbModal Then
            ' A modal form is disposed as soon as its dialog closes.
            f.ShowDialog()
            f.Dispose()
            f = Nothing
        Else
            ' A non-Form MdiParent becomes the owner only when the caller passed none.
            If Not MdiParent Is Nothing Then
                If TypeOf (MdiParent) Is Form Then
                    f.MdiParent = MdiParent
                Else
                    If Owner Is Nothing Then
                        Owner = MdiParent
                    End If
                End If
            End If
            If Owner Is Nothing Then
                f.Show()
            Else
                f.ShowInTaskbar = False
                If TypeOf (Owner) Is Form Then
                    f.Show(Owner)
                Else
                    If TypeOf (Owner) Is Panel Then
                        ' A form must stop being top-level before it can be added to another
                        ' control's Controls.
                        f.TopLevel = False
                        f.Dock = DockStyle.Fill
                        f.Show()
                        Owner.Controls.Add(f)
                    Else
                        ' Owner is late-bound here and must expose TabPages. If a module status
                        ' panel exists, the whole status strip is hidden; otherwise only the
                        ' client, account and user labels are hidden.
                        If Not StatusBarStatePanel Is Nothing Or Not StatusBarHelpPanel Is Nothing Then
                            f.StatusStrip1.Visible = False
                        Else
                            f.stbClientName.Visible = False
                            f.stbAccountName.Visible = False
                            f.stbUserName.Visible = False
                        End If
                        Owner.TabPages.Add(f)
                    End If
                End If
            End If
        End If
    End Sub


   
End Module
