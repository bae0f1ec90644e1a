''' <summary>
''' 自定义权限排序：ParentID 之下的分组和功能(t_CustomFunctions)的次序(FIndex)，用上移和下移调整。
''' </summary>
Friend Class frmFunctionSetCustomNodeMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form loads; Load lists only the rows whose FParentID equals
    ''' this value.
    ''' </summary>
    Friend ParentID As Integer
    ''' <summary>
    ''' Holds each listed row's FID at the same index as its ListBox1 entry. MoveItem moves both
    ''' together, so btnOK_Click writes each FIndex to the right row.
    ''' </summary>
    Private IDs As New List(Of Integer)
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.ListBox1 = New System.Windows.Forms.ListBox : Me.btnUp = New System.Windows.Forms.Button : Me.btnDown = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.ListBox1.SetBounds(12, 12, 220, 260) : Me.ListBox1.Name = "ListBox1"
        Me.btnUp.SetBounds(240, 12, 75, 25) : Me.btnUp.Text = "上移(&U)" : Me.btnUp.Name = "btnUp"
        Me.btnDown.SetBounds(240, 43, 75, 25) : Me.btnDown.Text = "下移(&D)" : Me.btnDown.Name = "btnDown"
        Me.btnOK.SetBounds(240, 216, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(240, 247, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(327, 284)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBox1, Me.btnUp, Me.btnDown, Me.btnOK, Me.btnCancel})
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmFunctionSetCustomNodeMgr"
        Me.Text = "排序"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmFunctionSetCustomNodeMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetSkin(Me, ModSkin.Skin)
        ' Rows arrive in their current FIndex order, and FCode breaks ties, so equal indexes still
        ' list in a fixed order.
        For Each Row As DataRow In m_Cnn.GetDataTable("Select FID,FCode,FName from t_CustomFunctions Where FParentID=" & ParentID & " Order by FIndex,FCode").Rows
            IDs.Add(Row("FID"))
            ListBox1.Items.Add(Row("FCode") & " " & Row("FName"))
        Next
    End Sub

    Private Sub MoveItem(ByVal Offset As Integer)
        Dim i As Integer = ListBox1.SelectedIndex
        ' Does nothing when no item is selected or the move would leave the list. For example, Up
        ' on index 0 gives -1, so the list is unchanged.
        If i < 0 OrElse i + Offset < 0 OrElse i + Offset >= ListBox1.Items.Count Then Exit Sub
        Dim Item As Object = ListBox1.Items(i), ID As Integer = IDs(i)
        ListBox1.Items.RemoveAt(i) : IDs.RemoveAt(i)
        ListBox1.Items.Insert(i + Offset, Item) : IDs.Insert(i + Offset, ID)
        ' Reselecting the moved item lets repeated clicks keep moving the same entry.
        ListBox1.SelectedIndex = i + Offset
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveItem(-1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveItem(1)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Renumbers every item from 1 by its list position, so three items get FIndex 1, 2 and 3,
        ' and any earlier gaps or ties are removed.
        For i As Integer = 0 To IDs.Count - 1
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@Index", i + 1, System.Data.SqlDbType.Int)
            Paras.Add("@ID", IDs(i), System.Data.SqlDbType.Int)
            m_Cnn.Execute("Update t_CustomFunctions Set FIndex=@Index Where FID=@ID", Paras)
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
