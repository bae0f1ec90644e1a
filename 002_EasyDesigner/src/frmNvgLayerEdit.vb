' Dialog for adding or editing one graphic navigation layer row in t_menu_nvg_layer. The caller
' sets EditMode, and ParentID for a new layer or LayerID for an existing one, before the form
' loads; Load fills the fields from that row when editing. The OK handler validates the input,
' checks that the code is unique, and then inserts or updates the row. After an insert it opens a
' designer for the new layer. After an update it carries a renamed code into the related tables,
' updates any open designer and re-parents other selected rows in the root grid.
Imports Easy.Win.UIBill
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.EasyUser
Public Class frmNvgLayerEdit

    Inherits Form
    Friend ParentID As Integer
    Public LayerID As String
    Public EditMode As DBKeyAddOrEdit
    ''' <summary>
    ''' The code as loaded, set only in edit mode; it is the WHERE key for the update and for the
    ''' rename cascade.
    ''' </summary>
    Dim OldLayerID As String
    ''' <summary>
    ''' Optional designer window to keep in sync after an edit; it is left alone when it is Nothing.
    ''' </summary>
    Friend DesignerForm As frmNvgLayerDesigner

    Private Sub frmNvgLayerEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtParentCode.Connection = Cnn
        If EditMode = DBKeyAddOrEdit.Add Then
            txtParentCode.Value = ParentID
            Me.Text = "新建图形导航层"
        Else
            Me.Text = "修改图形导航层"
            Dim dr = Cnn.GetSingleRow("Select * from t_menu_nvg_layer Where FLayerID='" + EasyFC.SQLEncode(LayerID) + "'")
            txtParentCode.value = Easy.Win.EasyFC.IsNull(dr("FParentID"), 0, "", False)
            txtID.Text = dr("FLayerID")
            txtName.Text = dr("FLayerName")
            txtComment.Text = dr("FComment")
            OldLayerID = dr("FLayerID")
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If Trim(txtID.Text) = "" Then
            MsgBox("请输入层代码！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "提示")
            txtID.Focus()
            Exit Sub
        ElseIf (InStr(Trim(txtID.Text), "'") > 0) Or (InStr(Trim(txtID.Text), " ") > 0) Then
            MsgBox("代码中不能有空格、单引号之类的字符！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "提示")
            txtID.Focus()
            Exit Sub
        ElseIf Trim(txtName.Text) = "" Then
            MsgBox("请输入层名称！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "提示")
            txtName.Focus()
            Exit Sub
        End If

        Dim ID As String = EasyFC.SQLEncode(Trim(txtID.Text))
        Dim Name As String = EasyFC.SQLEncode(Trim(txtName.Text))

        ' EditMode and the old code are passed along, so the check has the row being edited as
        ' context.
        If EasyUser.IsUnique(Cnn, "t_menu_nvg_layer", "FLayerID", ID, EditMode, OldLayerID, "", "指定图层代码已存在！", DBKeyDataType.String) = False Then
            txtID.Focus()
            Exit Sub
        End If

        Dim SQL As String
        If EditMode = DBKeyAddOrEdit.Add Then
            ' FIndex is one more than the largest FIndex among siblings: if the siblings under
            ' parent 5 peak at 3, the new row gets 4. With no siblings, IsNull gives 0+1=1.
            SQL = "Insert into t_menu_nvg_layer(FParentID,FLayerID,FLayerName,FComment,FActiveNodeID,FShowCorrelative,FModiDate,FIndex)values(" & _
                txtParentCode.Value & _
                ",'" & ID & _
                "','" & Name & _
                "','" & Easy.Win.EasyFC.SQLEncode(txtComment.Text) & _
                "','',1,getdate()," & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_menu_nvg_layer where FParentID=" & txtParentCode.Value) & ")"
            Cnn.Execute(SQL)

            ' The dialog closes before the new layer's designer opens as an MDI child of MainWin.
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Dim frm As New Easy.Designer.frmNvgLayerDesigner
            frm.MdiParent = MainWin
            frm.LayerID = ID
            frm.Show()
        Else
            SQL = "Update t_menu_nvg_layer set FParentID=" & txtParentCode.Value & _
                    ",FLayerID='" & ID & _
                    "',FLayerName='" & Name & _
                    "',FComment='" & Easy.Win.EasyFC.SQLEncode(txtComment.Text) & _
                    "',FModiDate=getdate() Where FLayerID='" & EasyFC.SQLEncode(OldLayerID) & "'"
            Cnn.Execute(SQL)
            ' The comparison ignores case, so renaming "abc" to "ABC" skips the cascade to the ctl
            ' and correlative tables.
            If LCase(ID) <> LCase(Trim(OldLayerID)) Then
                Cnn.Execute("Update t_menu_nvg_layer_ctl set FLayerID='" + ID + "' Where FLayerID='" + EasyFC.SQLEncode(OldLayerID) + "'")
                Cnn.Execute("Update t_menu_nvg_layer_correlative set FLayerID='" + ID + "' Where FLayerID='" + EasyFC.SQLEncode(OldLayerID) + "'")
            End If
            If DesignerForm IsNot Nothing Then
                DesignerForm.LayerID = Trim(txtID.Text)
                DesignerForm.LayerName = Trim(txtName.Text)
                ' The title keeps its trailing "*" while the designer reports unsaved edits.
                DesignerForm.Text = "图形导航层-" + Trim(txtID.Text) + "-" + Trim(txtName.Text) & IIf(DesignerForm.Edited, "*", "")
                If LCase(Trim(txtID.Text)) <> LCase(OldLayerID) Then
                    ' The lock moves from the old code to the new one only when DataLocked is
                    ' False.
                    If DesignerForm.DataLocked = False Then
                        EasyUser.UnLockData("t_menu_nvg_layer", OldLayerID)
                        EasyUser.LockData("t_menu_nvg_layer", Trim(txtID.Text), Nothing)

                    End If
                End If
            End If
            ' Every selected row other than the grid's current row gets the same parent as this
            ' layer.
            For r As Integer = 0 To MainWin.frmRoot.Grid.Rows.Count - 1
                If MainWin.frmRoot.Grid.Rows(r).Selected AndAlso r <> MainWin.frmRoot.Grid.Row Then
                    Cnn.Execute("Update t_menu_nvg_layer set FParentID=" & txtParentCode.Value & " Where FLayerID='" & EasyFC.SQLEncode(Convert.ToString(MainWin.frmRoot.Grid.Item(r, "FLayerID"))) & "'")
                End If
            Next
            ' The grid is refreshed so it shows the new codes, names and parents.
            MainWin.frmRoot.Grid.RefreshData()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub
End Class
