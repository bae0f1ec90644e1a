' Finds controls and grids inside nested form containers, and reads and writes default field
' values for templates. GetContainer and GetActiveGrid walk group boxes, panels, docking tabs and
' split containers recursively, stopping at the first match. The default-value routines keep a
' per-user value beside a template-wide value. Reads prefer the user's row, and saves replace it
' with a delete followed by an insert. GetBaseDefaultSaveValue turns a displayed default into the
' value to store by looking it up in a source table.
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports C1.Win.C1Command

Partial Friend Module ModDW
    ''' <summary>
    ''' Depth-first search for a container by name; returns Nothing when no match is found anywhere
    ''' below Container.
    ''' </summary>
    Friend Function GetContainer(ByVal Container As Object, ByVal Name As String) As Object
        For Each Obj As Object In Container.Controls
            If TypeOf Obj Is Easy.Win.Input.GroupBox OrElse TypeOf Obj Is Easy.Win.Input.Panel Then
                If Obj.Name = Name Then Return Obj
                Dim Obj1 As Object = GetContainer(Obj, Name)
                If Obj1 IsNot Nothing Then Return Obj1
            ElseIf TypeOf Obj Is C1DockingTab Then
                Dim I As Integer

                ' The docking tab's own name is compared case-insensitively, but its pages' names
                ' are compared exactly. A name match on the tab control yields its first page, or
                ' the form's Page when it has no pages.
                If LCase(Obj.Name) = LCase(Name) Then
                    If Obj.TabPages.Count > 0 Then
                        Return Obj.TabPages(0)
                    Else
                        Return Container.FindForm.Page
                    End If
                End If

                ' Each page is checked by name before its children are searched, so a page wins
                ' over a same-named control nested inside it.
                For I = 0 To Obj.TabPages.Count - 1
                    If Obj.TabPages(I).Name = Name Then Return Obj.TabPages(I)
                    Dim Obj1 As Object = GetContainer(Obj.TabPages(I), Name)
                    If Obj1 IsNot Nothing Then Return Obj1
                Next


            ElseIf TypeOf Obj Is System.Windows.Forms.SplitContainer Then
                ' Panel1 and its whole subtree are searched before Panel2 is looked at.
                If Obj.Panel1.Name = Name Then Return Obj.Panel1
                Dim Obj1 As Object = GetContainer(Obj.Panel1, Name)
                If Obj1 IsNot Nothing Then Return Obj1
                If Obj.Panel2.Name = Name Then Return Obj.Panel2
                Obj1 = GetContainer(Obj.Panel2, Name)
                If Obj1 IsNot Nothing Then Return Obj1
            End If
        Next
    End Function

    ''' <summary>
    ''' Picks the grid to act on: from a tab page's children, otherwise from the focused control,
    ''' falling back to the first visible qualifying grid in dw.ControlsX.
    ''' </summary>
    Public Function GetActiveGrid(ByVal dw As DataWindow, ByVal Parent As Object, Optional ByVal MustEditable As Boolean = True) As EasyGrid
        Dim Obj As Object

        ' On a tab page, children are examined in order; container children are searched
        ' recursively and the first grid found wins.
        If TypeOf Parent Is C1DockingTabPage Then
            For Each Obj In Parent.Controls
                If TypeOf Obj Is EasyGrid Then
                    ' With MustEditable False, any visible grid qualifies; with True it must also
                    ' allow editing.
                    If Obj.Visible AndAlso (Not MustEditable OrElse Obj.AllowEditing) Then Return Obj
                ElseIf TypeOf Obj Is System.Windows.Forms.ContainerControl Then
                    Dim Found As EasyGrid = GetActiveGrid(dw, Obj, MustEditable)
                    If Found IsNot Nothing Then Return Found
                End If
            Next
        Else
            Obj = Parent.ActiveControl
            ' A focused grid is returned as-is, with no Visible or AllowEditing check.
            If TypeOf Obj Is EasyGrid Then Return Obj
            If TypeOf Obj Is System.Windows.Forms.SplitContainer Then
                If TypeOf Obj.ActiveControl Is EasyGrid AndAlso (Not MustEditable OrElse Obj.ActiveControl.AllowEditing) Then Return Obj.ActiveControl
                ' The split container is not a tab page, so the recursive call takes the
                ' ActiveControl branch again, one level deeper.
                Return GetActiveGrid(dw, Obj, MustEditable)
            End If

            For Each Obj In dw.ControlsX
                If TypeOf Obj Is EasyGrid AndAlso Obj.Visible AndAlso (Not MustEditable OrElse Obj.AllowEditing) Then Return Obj
            Next
        End If
    End Function

    Private Sub NavigateUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start(sender.DB_NavigateUrl)
    End Sub

#Region "默认值"

    Private ActiveByName As String

    Public Function ReadBaseDefaultValue(ByVal TemplateID As String, ByVal FieldName As String) As String
        ' The user's own value (FClass=0, FUserID=UserID) is tried first; single quotes are
        ' doubled, so a name like O'Neil is sent as O''Neil.
        ReadBaseDefaultValue = CnnMain.GetSingleValue("Select FDefaultValue from t_m_def_base Where FClass=0 And FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName='" & Replace(FieldName, "'", "''") & "' And FUserID=" & UserID)
        ' When the user has no row, the result falls back to the template-wide default in
        ' t_m_ctl_base.
        If ReadBaseDefaultValue Is Nothing Then
            ReadBaseDefaultValue = CnnMain.GetSingleValue("Select FDefaultValue from t_m_ctl_base Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName='" & Replace(FieldName, "'", "''") & "'")
        End If
    End Function

    Public Sub SaveBaseDefaultValue(ByVal TemplateID As String, ByVal FieldName As String, ByVal DefaultValue As String)
        ' Deleting first keeps the following insert from adding a second user row for the same
        ' template and field.
        CnnMain.Execute("Delete from t_m_def_base Where FClass=0 And FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FFieldName='" & Replace(FieldName, "'", "''") & "' And FUserID=" & UserID)
        CnnMain.Execute("Insert Into t_m_def_base(FClass,FTemplateID,FFieldName,FUserID,FDefaultValue)Values(0,'" & Replace(TemplateID, "'", "''") & "','" & Replace(FieldName, "'", "''") & "'," & UserID & ",'" & SQLEncode(DefaultValue) & "')")
    End Sub

    Public Function ReadGridColDefaultValue(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String) As String
        ' Same two-level lookup as ReadBaseDefaultValue, with the key widened by GridID.
        ReadGridColDefaultValue = CnnMain.GetSingleValue("Select FDefaultValue from t_m_def_gridcol Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FGridID=" & GridID & " And FFieldName='" & Replace(FieldName, "'", "''") & "' And FUserID=" & UserID)
        If ReadGridColDefaultValue Is Nothing Then
            ReadGridColDefaultValue = CnnMain.GetSingleValue("Select FDefaultValue from t_m_ctl_gridcol Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FGridID=" & GridID & " And FFieldName='" & Replace(FieldName, "'", "''") & "'")
        End If
    End Function

    Public Sub SaveGridColDefaultValue(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String, ByVal DefaultValue As String)
        ' Delete-then-insert keeps one user row per template, grid and field.
        CnnMain.Execute("Delete from t_m_def_gridcol Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FGridID=" & GridID & " And FFieldName='" & Replace(FieldName, "'", "''") & "' And FUserID=" & UserID)
        CnnMain.Execute("Insert Into t_m_def_gridcol(FTemplateID,FGridID,FFieldName,FUserID,FDefaultValue)Values('" & Replace(TemplateID, "'", "''") & "'," & GridID & ",'" & Replace(FieldName, "'", "''") & "'," & UserID & ",'" & SQLEncode(DefaultValue) & "')")
    End Sub

    Public Function GetBaseDefaultSaveValue(ByVal TemplateID As String, ByVal FieldName As String) As Object
        Dim Row As DataRow

        ' The left join with isnull returns the user's default when present, otherwise the
        ' template's. Nothing is returned when no template row exists or the chosen default is
        ' empty.
        Row = CnnMain.GetSingleRow("Select a.FSrcTable,a.FTextField,a.FSrcField,isnull(b.FDefaultValue,a.FDefaultValue) as FDefaultValue_u from t_m_ctl_base a left outer join t_m_def_base b on a.FTemplateID=b.FTemplateID And b.FClass=0 And a.FFieldName=b.FFieldName And b.FUserID=" & UserID & " Where a.FTemplateID='" & Replace(TemplateID, "'", "''") & "' And a.FFieldName='" & Replace(FieldName, "'", "''") & "'")
        If Row IsNot Nothing AndAlso Row("FDefaultValue_u") <> "" Then
            ' Without a source table, or when the displayed and stored fields are the same, the
            ' default is already the value to save.
            If Row("FSrcTable") = "" Then
                Return Row("FDefaultValue_u")
            ElseIf Row("FTextField") = Row("FSrcField") Then
                Return Row("FDefaultValue_u")
            Else
                ' Otherwise the default holds display text, which is translated to the stored
                ' value. Example: with FTextField "name" and FSrcField "code", a default of "Kg"
                ' runs Select code From the source table Where name='Kg'.
                Return CnnMain.GetSingleValue("Select " & Row("FSrcField") & " From " & Row("FSrcTable") & " Where " & Row("FTextField") & "='" & Replace(Row("FDefaultValue_u").ToString, "'", "''") & "'")
            End If
        End If
    End Function


    Public Function GetGridColDefaultSaveValue(ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String)
        Dim Row As DataRow

        Row = CnnMain.GetSingleRow("Select a.*,isnull(b.FDefaultValue,a.FDefaultValue) as FDefaultValue_u from t_m_ctl_gridCol a left outer join t_m_def_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID And a.FFieldName=b.FFieldName And b.FUserID=" & UserID & " Where a.FTemplateID='" & Replace(TemplateID, "'", "''") & "' And a.FGridID=" & GridID & " And a.FFieldName='" & Replace(FieldName, "'", "''") & "'")
    End Function

#End Region

End Module
