' Drives the property grid of the layer property form. Entering a value cell shows the row's
' description in a label and sets up column 3's editor from the row's PropEnum text: a drop-down
' control, a fixed list, an edit button, or IDs read from the database according to the QueryType
' row. The get and set helpers find rows by name in column 2 and read or write PropValue.
' BeforeEdit records the old text and blocks node and read-only rows. Disposal clears the PropForm
' references held by two modules.
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports System.Environment

Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblComment As System.Windows.Forms.Label

    Private Sub PropGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.EnterCell
        With PropGrid
            If .Row < 0 Then Exit Sub
            ' When PropDesc is blank, the label falls back to PropText followed by a full-width
            ' stop.
            If Trim(CStr(.Item(.Row, "PropDesc"))) = "" Then
                LblComment.Text = .Item(.Row, "PropText") & "。"
            Else
                LblComment.Text = CStr(.Item(.Row, "PropDesc"))
            End If

            If .Col = 3 Then
                If .Rows(.Row).IsNode Then Exit Sub
                ' Both the combo list and the editor are cleared first so a setting left by the
                ' previously entered row does not carry over to this one.
                .Cols(3).ComboList = ""
                .Cols(3).Editor = Nothing

                Select Case True
                    Case .Item(.Row, "PropEnum") = "Anchor"
                        .Cols(3).Editor = C1DropDownControl1
                        C1DropDownControl1.Tag = .Item(.Row, 3)
                    ' Everything after the five-character prefix becomes the combo list, so
                    ' "LIST:|A|B" gives "|A|B".
                    Case Strings.Left(CStr(.Item(.Row, "PropEnum")), 5) = "LIST:"
                        Dim sTmp As String
                        sTmp = Mid(CStr(.Item(.Row, "PropEnum")), 6)
                        .Cols(3).ComboList = sTmp
                    Case Strings.Left(CStr(.Item(.Row, "PropEnum")), 7) = "Button:"
                        .Cols(3).ComboList = "|..." '只有编辑按钮的编辑列
                    Case Strings.Left(CStr(.Item(.Row, "PropEnum")), 16) = "Button-ReadOnly:"
                        .Cols(3).ComboList = "..." '只有只读编辑按钮的编辑列
                    Case .Item(.Row, "PropEnum") = "QueryID" '查询函数的QueryID属性
                        Dim SQL As String, sList As String
                        Dim pValue As Object
                        pValue = GetPropertyFromPropGrid("QueryType")
                        ' The QueryType row picks the source table. For "单据列表", "报警提醒" or any
                        ' other value SQL stays empty, so the combo list ends up cleared.
                        Select Case pValue
                            Case "报表"
                                SQL = "Select FReportID as FQueryID from t_r_main Where FReportStyle>=0 order by FReportID" '查询类型：0--查询报表,1--标准查询,2--用户查询
                            Case "查询"
                                SQL = "Select FQueryID from t_r_sql_query Where FQueryType=1 order by FQueryID"
                            Case "基础资料"
                                SQL = "Select FItemClassID as FQueryID from t_ItemClass order by FItemClassID"
                            Case "单据"
                                SQL = "Select FTemplateID as FQueryID from t_m_form Where FClass=0 order by FTemplateID"
                            Case "单据列表"
                            Case "报警提醒"
                        End Select

                        sList = ""
                        If SQL <> "" Then
                            Dim dtQueryID As DataTable
                            Dim drQueryID As DataRow
                            dtQueryID = Cnn.GetDataTable(SQL)
                            For Each drQueryID In dtQueryID.Rows
                                ' Each ID gets a leading "|", so IDs 3 and 7 yield "|3|7".
                                sList = sList & "|" & drQueryID.Item("FQueryID")
                            Next
                            dtQueryID.Dispose()
                            dtQueryID = Nothing
                        End If

                        .Cols(3).ComboList = sList
                End Select
            End If
        End With
    End Sub

    Public Sub SetPropertyToPropGrid(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal DoItemChange As Boolean = False)
        Dim iRow As Integer
        With PropGrid
            ' Searches column 2 from row 0 for an exact, case-sensitive match. FindRow returns -1
            ' when no row matches.
            iRow = .FindRow(PropertyName, 0, 2, True, True, True)
            If iRow > 0 Then
                .Item(iRow, "PropValue") = PropertyValue
                If DoItemChange Then
                    ' Calling the AfterEdit handler directly makes a programmatic change go
                    ' through the same processing as a user edit in the PropValue column.
                    PropGrid_AfterEdit(PropGrid, New C1.Win.C1FlexGrid.RowColEventArgs(iRow, .Cols("PropValue").Index))
                End If
            End If
        End With
    End Sub

    Public Function GetPropertyFromPropGrid(ByVal PropertyName As String) As Object
        Dim iRow As Integer
        Dim oTmp As Object
        With PropGrid
            iRow = .FindRow(PropertyName, 0, 2, True, True, True)
            If iRow >= 0 Then
                GetPropertyFromPropGrid = .Item(iRow, "PropValue")
            Else
                ' oTmp is never assigned, so an unknown property name returns Nothing.
                GetPropertyFromPropGrid = oTmp
            End If
        End With
    End Function

    Private Sub PropGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.BeforeEdit
        With PropGrid
            If e.Col = 3 Then
                ' The old text is stored before any cancel decision, so it is captured even for
                ' node or read-only rows.
                _BeforeEditValue = CStr(.Item(e.Row, e.Col))
                If .Rows(e.Row).IsNode Then e.Cancel = True
                If PropGrid.Item(e.Row, "PropEnum") = "ReadOnly" Then e.Cancel = True
            End If
        End With
    End Sub

    Private Sub frmNvgLayerProperty_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Both modules' form references are cleared so neither keeps pointing at this disposed
        ' form.
        ModNvgLayerDesign.PropForm = Nothing
        ModDesign.PropForm = Nothing
    End Sub

    Private Sub btnExpandedAndCollapsedAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpandedAndCollapsedAll.Click
        '全部展开、全部收缩节点
        With PropGrid
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                If .Rows(i).IsNode Then
                    ' The button's Tag selects expand or collapse. The toggle after the loop flips
                    ' it between "Expanded" and "", so successive clicks alternate.
                    If sender.tag = "Expanded" Then
                        .Rows(i).Node.Expanded = True
                    Else
                        .Rows(i).Node.Collapsed = True
                    End If
                End If
            Next
        End With
        If sender.tag = "" Then
            sender.tag = "Expanded"
        Else
            sender.tag = ""
        End If
    End Sub

End Class
