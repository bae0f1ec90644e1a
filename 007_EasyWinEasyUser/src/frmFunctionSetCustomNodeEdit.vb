''' <summary>
''' 自定义权限的分组或功能(EditFunction)的新增(ParentID 之下)或修改(ID)：t_CustomFunctions 的代码和名称。
''' </summary>
Friend Class frmFunctionSetCustomNodeEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Defaults to add mode. The caller sets EditMode, EditFunction and either ParentID (for an
    ''' add) or ID (for an edit) before showing the form, because Load and btnOK_Click read these
    ''' fields.
    ''' </summary>
    Friend EditMode As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd
    Friend EditFunction As Boolean
    Friend ParentID As Integer
    Friend ID As Integer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox : Me.txtName = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 60, 20) : Me.Label1.Text = "代码："
        Me.txtCode.SetBounds(75, 12, 210, 21) : Me.txtCode.Name = "txtCode"
        Me.Label2.SetBounds(12, 45, 60, 20) : Me.Label2.Text = "名称："
        Me.txtName.SetBounds(75, 42, 210, 21) : Me.txtName.Name = "txtName"
        Me.btnOK.SetBounds(129, 78, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(210, 78, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(300, 115)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtCode, Me.Label2, Me.txtName, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmFunctionSetCustomNodeEdit"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmFunctionSetCustomNodeEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetSkin(Me, ModSkin.Skin)
        ' Builds the title from two choices, function or group and add or edit. For example,
        ' editing a group gives "分组－修改".
        Me.Text = IIf(EditFunction, "功能", "分组") & "－" & IIf(EditMode = DBKeyAddOrEdit.recAdd, "新增", "修改")
        If EditMode = DBKeyAddOrEdit.recEdit Then
            ' In edit mode the text boxes are filled from the t_CustomFunctions row whose FID is
            ' ID. If no row matches, the boxes stay empty.
            Dim Row As DataRow = m_Cnn.GetSingleRow("Select FCode,FName,FParentID from t_CustomFunctions Where FID=" & ID)
            If Row IsNot Nothing Then
                txtCode.Text = IsNullValue(Row("FCode"))
                txtName.Text = IsNullValue(Row("FName"))
                ' Reloads ParentID from the stored row, so in edit mode any value the caller set
                ' is replaced.
                ParentID = Val(IsNullValue(Row("FParentID")))
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Both fields are checked after trimming, so input of only spaces counts as empty and the
        ' dialog stays open.
        If Trim(txtCode.Text) = "" OrElse Trim(txtName.Text) = "" Then
            MsgBox("请输入代码和名称！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' For an edit, IsUnique also receives the row's current FCode looked up by ID. For an add,
        ' it receives an empty string.
        If Not ModDB.IsUnique(m_Cnn, "t_CustomFunctions", "FCode", Trim(txtCode.Text), IIf(EditMode = DBKeyAddOrEdit.recAdd, DBKeyAddOrEdit.recAdd, DBKeyAddOrEdit.recEdit), IIf(EditMode = DBKeyAddOrEdit.recAdd, "", IsNullValue(GetValue(m_Cnn, "Select FCode from t_CustomFunctions Where FID=@p0", ID))), "", "该代码已使用！", DBKeyDataType.String) Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@Code", Trim(txtCode.Text), System.Data.SqlDbType.NVarChar)
        Paras.Add("@Name", Trim(txtName.Text), System.Data.SqlDbType.NVarChar)
        If EditMode = DBKeyAddOrEdit.recAdd Then
            ' The new FID is one more than the largest FID in the table, or 1 when the table is
            ' empty. With FIDs 1–5, the new FID is 6.
            Paras.Add("@ID", Val(IsNullValue(m_Cnn.GetSingleValue("Select IsNull(max(FID),0)+1 from t_CustomFunctions"))), System.Data.SqlDbType.Int)
            Paras.Add("@ParentID", ParentID, System.Data.SqlDbType.Int)
            Paras.Add("@IsFunction", IIf(EditFunction, 1, 0), System.Data.SqlDbType.Int)
            ' The new row's FIndex is placed after its siblings under ParentID. Siblings with
            ' FIndex 1 and 3 give 4.
            Paras.Add("@Index", Val(IsNullValue(GetValue(m_Cnn, "Select IsNull(max(FIndex),0)+1 from t_CustomFunctions Where FParentID=@p0", ParentID))), System.Data.SqlDbType.Int)
            m_Cnn.Execute("Insert Into t_CustomFunctions(FID,FCode,FName,FParentID,FIsFunction,FIndex)Values(@ID,@Code,@Name,@ParentID,@IsFunction,@Index)", Paras)
        Else
            Paras.Add("@ID", ID, System.Data.SqlDbType.Int)
            ' An edit changes only the code and name. The parent, the kind and the order stay as
            ' they were.
            m_Cnn.Execute("Update t_CustomFunctions Set FCode=@Code,FName=@Name Where FID=@ID", Paras)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
