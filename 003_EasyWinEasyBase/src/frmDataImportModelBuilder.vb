' Builds an Excel import template from a grid of fields: the user ticks rows and the chosen field
' names are written as column headers in a new workbook. On load the grid is bound to CnnMain and
' filled for ItemClassID, so that field must be set before the form is shown. Rows flagged
' FMustInput cannot have their FSelected cell edited and are skipped by Deselect All, but the
' FCode row is exempt from both rules.
Imports C1.Win.C1FlexGrid.VisualStyles
Imports C1.C1Excel
Public Class frmDataImportModelBuilder
    ''' <summary>
    ''' Key passed to EasyGrid1.Retrieve on load to choose which fields are listed.
    ''' </summary>
    Friend ItemClassID As String

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuild.Click
        Dim myDia As SaveFileDialog
        myDia = New SaveFileDialog
        myDia.Filter = "Excel文档(*.xls)|*.xls"
        Dim myBook As C1XLBook
        ' n starts at 0, as VB initialises Integer locals, and counts the columns written so far.
        Dim i, n As Integer
        If myDia.ShowDialog = DialogResult.OK Then
            myBook = New C1XLBook
            With myBook.Sheets(0)
                For i = 0 To Me.EasyGrid1.Rows.Count - 1
                    If Me.EasyGrid1.Item(i, "FSelected") = 1 Then
                        ' Selected names fill row 0 left to right in grid order, so ticked grid
                        ' rows 0, 3 and 5 land in columns 0, 1 and 2 with no gaps.
                        .Item(0, n).Value = Me.EasyGrid1.Item(i, "FName")
                        n = n + 1
                    End If
                Next
            End With
            ' A save failure is only reported and the workbook is still disposed below.
            Try
                myBook.Save(myDia.FileName)
            Catch ex As Exception
                MsgBox("生成导入模板错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End Try
            myBook.Dispose()
            myBook = Nothing
        End If
        myDia.Dispose()
        myDia = Nothing
    End Sub

    Private Sub frmDataImportModelBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call EasyUser.SetSkin(Me)
        Call EasyUser.SetFormLanguage("Basic.frmDataImportModelBuilder", Me)
        Me.EasyGrid1.Connection = CnnMain
        Me.EasyGrid1.Retrieve(ItemClassID)
    End Sub

    Private Sub EasyGrid1_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles EasyGrid1.BeforeEdit
        If e.Col = Me.EasyGrid1.Cols.IndexOf("FSelected", True) Then
            ' Cancelling the edit keeps a required field's tick fixed, except for FCode, which the
            ' user may toggle.
            If Me.EasyGrid1.Item(e.Row, "FMustInput") = 1 And Me.EasyGrid1.Item(e.Row, "FSQLColumnName") <> "FCode" Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Dim i As Integer
        For i = 0 To Me.EasyGrid1.Rows.Count - 1
            Me.EasyGrid1.Item(i, "FSelected") = 1
        Next
    End Sub

    Private Sub btnDiSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDiSelAll.Click
        Dim i As Integer
        For i = 0 To Me.EasyGrid1.Rows.Count - 1
            ' Mirrors the BeforeEdit rule, leaving required non-FCode rows unchanged.
            If Me.EasyGrid1.Item(i, "FMustInput") = 0 Or Me.EasyGrid1.Item(i, "FSQLColumnName") = "FCode" Then
                Me.EasyGrid1.Item(i, "FSelected") = 0
            End If
        Next
    End Sub
End Class
