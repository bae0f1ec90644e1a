' Builds a legend of the dynamic cell and row styles saved for one grid layout.
' ShowGridDynStyleDesc reads the stored style expressions and splits each into groups of three
' tab-separated fields. For each usable group it adds two columns: a swatch whose header cell
' carries the parsed CellStyle, then a header holding the group's second field. The control is
' visible only when Show is set and at least one column exists, so both ShowGridDynStyleDesc and
' the Show setter recompute Visible.
Imports C1.Win.C1FlexGrid

Public Class GridDynStyleDescViewer
    Private m_Show As Boolean
    Friend Sub ShowGridDynStyleDesc(ByVal GridID As String, ByVal ProjName As String)
        ' Clearing the columns first makes each call rebuild the legend from scratch.
        EasyGrid1.Cols.Count = 0
        ' The stored project name is ProjName without its first three characters, and a name
        ' starting with the two-character prefix tested here is looked up under user ID 0. Row
        ' styles get FIndex 10000 so they sort after the column entries.
        Dim Tmp As DataTable = m_Cnn.GetDataTable( _
            "Select FIndex,FDynamicCellStyleExpress as FDynamicStyleExpress from t_gridstyleproj_col Where FGridID='" & Replace(GridID, "'", "''") & "' And FProjName='" & Replace(Mid(ProjName, 4), "'", "''") & "'" & _
            " And FUserID=" & IIf(Strings.Left(ProjName, 2) = "共享", 0, [m_LoginUserID]) & " And FLanguageName='" & Replace(LanguageName, "'", "''") & "'" & _
            " And not FDynamicCellStyleExpress like ''" & _
            " Union All Select FIndex=10000,FDynamicRowStyleExpress as FDynamicStyleExpress from t_gridstyleproj Where FGridID='" & Replace(GridID, "'", "''") & "' And FProjName='" & Replace(Mid(ProjName, 4), "'", "''") & "'" & _
            " And FUserID=" & IIf(Strings.Left(ProjName, 2) = "共享", 0, [m_LoginUserID]) & " And FLanguageName='" & Replace(LanguageName, "'", "''") & "'" & _
            " And not FDynamicRowStyleExpress like ''" & _
            " Order By FIndex")
        Dim KeyStr As String
        Dim BandIndex, I As Integer, StyleExpress As String, S As CellStyle
        For I = 0 To Tmp.Rows.Count - 1
            StyleExpress = Tmp.Rows(I).Item("FDynamicStyleExpress")
            ' BandIndex runs 1, 4, 7, and so on, so fields BandIndex to BandIndex+2 form one
            ' group.
            For BandIndex = 1 To GetSubStringN(StyleExpress, ChrW(9)) Step 3
                KeyStr = GetSubString(StyleExpress, ChrW(9), BandIndex + 1)
                If KeyStr <> "" AndAlso GetSubString(StyleExpress, ChrW(9), BandIndex) <> "" Then
                    With EasyGrid1.Cols.Add()
                        .Width = 32
                        .Item(0) = "样式"
                        If EasyGrid1.Styles.Contains("DynamicStyle_" & I & "_" & BandIndex) Then EasyGrid1.Styles.Remove("DynamicStyle_" & I & "_" & BandIndex)
                        S = EasyGrid1.Styles.Add("DynamicStyle_" & I & "_" & BandIndex)
                        S.ParseString(GetSubString(StyleExpress, ChrW(9), BandIndex + 2))
                        EasyGrid1.SetCellStyle(0, .Index, S)
                    End With
                    With EasyGrid1.Cols.Add()
                        .Item(0) = GetSubString(StyleExpress, ChrW(9), BandIndex + 1)
                    End With
                    EasyGrid1.AutoSizeCol(EasyGrid1.Cols.Count - 1)
                End If
            Next
        Next
        Tmp.Dispose()
        Tmp = Nothing
        Visible = m_Show AndAlso EasyGrid1.Cols.Count > 0
    End Sub

    Public ReadOnly Property HaveDynStyleDesc() As Boolean
        Get
            Return EasyGrid1.Cols.Count > 0
        End Get
    End Property

    Public Property Show() As Boolean
        Get
            Return m_Show
        End Get
        Set(ByVal Value As Boolean)
            m_Show = Value
            Visible = Value AndAlso EasyGrid1.Cols.Count > 0
        End Set
    End Property

    Private Sub GridDynStyleDescViewer_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.BackColorChanged
        EasyGrid1.Styles.EmptyArea.BackColor = Me.BackColor
        EasyGrid1.Styles.Normal.BackColor = Me.BackColor
    End Sub

End Class
