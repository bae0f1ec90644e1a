''' <summary>
''' Imports rows of an Excel sheet into a grid of a bill (the command class "导入明细数据", and
''' ImportData): the grid import dialog (frmImportGridData2) for the grid named GridName (the
''' bill's first grid when empty), its visible columns as targets. With chkUpdate, an imported row
''' whose key columns match a row already in the grid overwrites that row instead of being added.
''' </summary>
Friend Class frmImportGridData
    Inherits frmImportGridData2

    Friend dw As BillDataWindow
    Friend GridName As String
    Friend WithEvents chkUpdate As System.Windows.Forms.CheckBox
    Private RowsBefore As Integer

    Public Sub New()
        MyBase.New()
        chkUpdate = New System.Windows.Forms.CheckBox
        chkUpdate.Text = "更新已有行"
        chkUpdate.AutoSize = True
        chkUpdate.Left = chkAppend.Right + 12
        chkUpdate.Top = chkAppend.Top
        chkUpdate.Anchor = chkAppend.Anchor
        chkAppend.Parent.Controls.Add(chkUpdate)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The target grid and its columns are set before the dialog's own Load reads them.
        If dw IsNot Nothing Then
            If GridName <> "" Then Grid = dw.Grid(GridName)
            If Grid Is Nothing Then Grid = dw.Grid
        End If
        If Grid IsNot Nothing Then
            Dim Captions As String = "", Names As String = ""
            For c As Integer = 0 To Grid.Cols.Count - 1
                If Grid.Cols(c).Visible AndAlso Grid.Cols(c).FieldName <> "" Then
                    Captions &= IIf(Captions <> "", "|", "") & Grid.Cols(c).Caption
                    Names &= IIf(Names <> "", "|", "") & Grid.Cols(c).FieldName
                End If
            Next
            ColCaptionList = Captions
            ColNameList = Names
            DataName = dw.TemplateID & "-" & IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
            RowsBefore = Grid.Rows.Count
        End If
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Runs after the dialog's import: with chkUpdate the new rows whose key (the grid's DBKey
    ''' columns, else its Unique ones) is that of an earlier row are written into that row.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If Not chkUpdate.Checked OrElse Grid Is Nothing Then Exit Sub
        If chkClear.Checked Then RowsBefore = 0
        Dim Keys As New List(Of Integer)
        For c As Integer = 0 To Grid.Cols.Count - 1
            If Grid.Cols(c).DBKey AndAlso LCase(Grid.Cols(c).FieldName) <> "fbillid" AndAlso LCase(Grid.Cols(c).FieldName) <> "forder" Then Keys.Add(c)
        Next
        If Keys.Count = 0 Then
            For c As Integer = 0 To Grid.Cols.Count - 1
                If Grid.Cols(c).Unique Then Keys.Add(c)
            Next
        End If
        If Keys.Count = 0 Then Exit Sub
        Dim r As Integer = Grid.Rows.Count - 1
        While r >= RowsBefore
            Dim Key As String = RowKey(r, Keys)
            For Old As Integer = 0 To RowsBefore - 1
                If RowKey(Old, Keys) = Key Then
                    For c As Integer = 0 To Grid.Cols.Count - 1
                        Dim v As Object = Grid.Item(r, c)
                        If Not Keys.Contains(c) AndAlso v IsNot Nothing AndAlso v & "" <> "" Then Grid.Item(Old, c) = v
                    Next
                    Grid.Rows.Delete(r)
                    Exit For
                End If
            Next
            r -= 1
        End While
    End Sub

    Private Function RowKey(ByVal Row As Integer, ByVal Keys As List(Of Integer)) As String
        Dim s As String = ""
        For Each c As Integer In Keys
            s &= LCase(Grid.Item(Row, c) & "") & vbTab
        Next
        Return s
    End Function

End Class
