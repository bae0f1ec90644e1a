' Defines a named business function and maps it to a SQL Server scalar or table-valued function.
' On load, the combo box is filled with the database's functions. A non-empty FN_Name switches the
' form to edit mode and prefills it from the three Friend fields. The side buttons create, modify
' or drop SQL functions, then reload the list and reselect FN_SQLName. OK checks that a name and a
' listed function are given and that the name is unique in t_r_ud_fc before the dialog closes with
' OK.
Imports System.Data
Imports Easy.Win.EasyFC

Public Class frmReportStyle3_OperationFCEdit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The caller sets these before showing the form; an empty FN_Name means a new definition.
    ''' </summary>
    Friend FN_Name As String  '函数名
    Friend FN_Paras As String '函数参数
    Friend FN_SQLName As String '函数SQL系统名

    Private Sub frmReportStyle3_UDSQLFCEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFN()
        If FN_Name = "" Then
            Me.Text = "新建业务函数"
        Else
            Me.Text = "修改业务函数【" & FN_Name & "】"
            txtName.Text = FN_Name
            txtParas.Text = FN_Paras
            cmbFN.Text = FN_SQLName
        End If
    End Sub

    Private Sub LoadFN()
        cmbFN.Items.Clear()

        Dim fnRow As DataRow
        Dim fnTable As DataTable

        ' In sysobjects, xtype 'FN' marks scalar functions and 'TF' marks table-valued functions,
        ' so other object types never appear in the list.
        fnTable = Cnn.GetDataTable("Select name from sysobjects Where xtype='FN' or xtype='TF' order by name")
        For Each fnRow In fnTable.Rows
            cmbFN.Items.Add(fnRow("name"))
        Next
        fnTable.Dispose()
        fnTable = Nothing
    End Sub

    Private Sub btnNewFN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFN.Click
        Dim dlg As New frmSQLSPEdit
        dlg._Type = 1
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadFN()
            ' Reselects the function stored in FN_SQLName, not the one just created in the editor.
            If FN_SQLName <> "" Then
                cmbFN.Text = FN_SQLName
            End If
        End If
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub btnRemoveFN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFN.Click
        If cmbFN.SelectedIndex >= 0 Then
            If MsgBox("确定删除函数""" & cmbFN.Text & """", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                Try
                    ' Any closing bracket in the name is doubled so the quoted identifier stays
                    ' intact; for example, a]b becomes [a]]b].
                    Cnn.Execute("drop function [" & Replace(cmbFN.Text, "]", "]]") & "]")
                    LoadFN()
                    If FN_SQLName <> "" Then
                        cmbFN.Text = FN_SQLName
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            End If
        End If
    End Sub

    Private Sub btnModiFN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModiFN.Click
        If cmbFN.SelectedIndex >= 0 Then
            Dim dlg As New frmSQLSPEdit
            dlg._Name = cmbFN.Text
            dlg._Type = 1
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                LoadFN()
                If FN_SQLName <> "" Then
                    cmbFN.Text = FN_SQLName
                End If
            End If
            dlg.Dispose()
            dlg = Nothing
        Else
            MsgBox("请先选择函数！", MsgBoxStyle.Exclamation, "提示")
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtName.Text) = "" Then
            MsgBox("请指定业务函数名称！", MsgBoxStyle.Exclamation, "提示")
            txtName.Focus()
            Exit Sub
        End If

        ' SelectedIndex is -1 when the text was typed rather than chosen from the list, so only
        ' existing functions pass.
        If cmbFN.SelectedIndex = -1 Then
            MsgBox("请指定对应的SQL函数！", MsgBoxStyle.Exclamation, "提示")
            cmbFN.Focus()
            Exit Sub
        End If

        If FN_Name = "" Then
            If Not EasyUser.IsUnique(Cnn, "t_r_ud_fc", "FFunctionName", SQLEncode(Trim(txtName.Text)), Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "该业务函数定义已经存在！", Win.EasyUser.DBKeyDataType.String) Then
                txtName.Focus()
                Exit Sub
            End If
        Else
            ' The extra filter leaves out the row with the original name, so saving an unchanged
            ' name does not count as a duplicate.
            If Not EasyUser.IsUnique(Cnn, "t_r_ud_fc", "FFunctionName", SQLEncode(Trim(txtName.Text)), Win.EasyUser.DBKeyAddOrEdit.Add, "", "FFunctionName<>'" & SQLEncode(FN_Name) & "'", "该业务函数定义已经存在！", Win.EasyUser.DBKeyDataType.String) Then
                txtName.Focus()
                Exit Sub
            End If
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' No DialogResult is set here, so a modal caller receives Cancel.
        Me.Close()
    End Sub

End Class
