Imports Easy.Win.EasyUser

''' <summary>
''' Adds or edits an auxiliary-data type (t_SubMesType): its group, code, name, code format,
''' input style, visibility and protection. Opened from the root tree (kind "A"); returns OK
''' after the row is written.
''' </summary>
Public Class FrmAssistantClassEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form is shown. Any value other than Add is treated as editing
    ''' FTypeID.
    ''' </summary>
    Public EditMode As DBKeyAddOrEdit
    ''' <summary>The type edited (edit mode).</summary>
    Public FTypeID As String
    ''' <summary>The group a new type goes to (add mode).</summary>
    Public ParentID As Integer

    ''' <summary>
    ''' These controls are created in code in New, not by a designer, and are laid out from top to
    ''' bottom in the order they are added.
    ''' </summary>
    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents txtTypeID As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtNumFormat As System.Windows.Forms.TextBox
    Friend WithEvents cmbInput As System.Windows.Forms.ComboBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkProtect As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    ''' <summary>
    ''' True when another user holds the lock on this type. The form is then read-only, and Closed
    ''' does not release a lock it never took.
    ''' </summary>
    Private DataLocked As Boolean

    Public Sub New()
        Dim Top As Integer = 12
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.txtParentCode.TextField = "FName"
        Me.txtParentCode.ValueField = "FID"
        ' The field is set to the control that AddLine returns, and that control is the one the
        ' rest of the form uses.
        Me.txtParentCode = ModReportData.AddLine(Me, "所属组：", Me.txtParentCode, Top)
        Me.txtTypeID = ModReportData.AddLine(Me, "代码：", New System.Windows.Forms.TextBox, Top)
        Me.txtName = ModReportData.AddLine(Me, "名称：", New System.Windows.Forms.TextBox, Top)
        Me.txtNumFormat = ModReportData.AddLine(Me, "代码格式：", New System.Windows.Forms.TextBox, Top)
        ' FInput: 0 the data are picked from the list only, 1 they may also be typed in.
        Me.cmbInput = ModReportData.AddLine(Me, "录入方式：", ModReportData.NewList("只能选择", "可以录入"), Top)
        Me.txtComment = ModReportData.AddLine(Me, "说明：", ModReportData.NewMemo(50), Top)
        Me.chkVisible = ModReportData.AddCheck(Me, "显示", Top)
        Me.chkProtect = ModReportData.AddCheck(Me, "保护", Top)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, Top)
    End Sub

    Private Sub FrmAssistantClassEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtParentCode.Connection = Cnn
        ' The group list shows the t_menu_tvw_group rows of class 'Ass', ordered by code.
        Me.txtParentCode.SourceString = "Select FID,FName from t_menu_tvw_group Where FClass='Ass' Order by FCode"
        If EditMode = DBKeyAddOrEdit.Add Then
            Me.Text = "辅助资料类别--新增"
            ' A new type starts in the group from ParentID, with input style 0 and visible turned
            ' on.
            Me.txtParentCode.Value(True) = ParentID
            Me.cmbInput.SelectedIndex = 0
            Me.chkVisible.Checked = True
        Else
            Me.Text = "辅助资料类别--修改"
            Dim Row As DataRow = Cnn.GetSingleRow("Select * from t_SubMesType Where FTypeID='" & Easy.Win.EasyFC.SQLEncode(FTypeID) & "'")
            If Row Is Nothing Then Exit Sub
            Me.txtParentCode.Value(True) = Easy.Win.EasyFC.IsNull(Row("FParentID"), 0, "", False)
            Me.txtTypeID.Text = Row("FTypeID")
            ' The code is the key in the Update's WHERE clause, so it cannot be changed while
            ' editing.
            Me.txtTypeID.ReadOnly = True
            Me.txtName.Text = ModReportData.CellText(Row("FName"))
            Me.txtNumFormat.Text = ModReportData.CellText(Row("FNumFormat"))
            ' Any FInput other than 1, including an empty value, shows as index 0.
            Me.cmbInput.SelectedIndex = IIf(CInt(Val(ModReportData.CellText(Row("FInput")))) = 1, 1, 0)
            Me.txtComment.Text = ModReportData.CellText(Row("FComment"))
            Me.chkVisible.Checked = ModReportData.CellBool(Row("FVisible"))
            Me.chkProtect.Checked = ModReportData.CellBool(Row("FProtect"))
            Dim LockedBy As String = ""
            ' If another user holds the lock, the form opens read-only. Otherwise this form takes
            ' the lock, and Closed releases it.
            If EasyUser.IsDataLocked("t_SubMesType", FTypeID, , LockedBy) Then
                DataLocked = True
                Me.Text &= "(只读)"
                Me.btnOk.Enabled = False
            Else
                EasyUser.LockData("t_SubMesType", FTypeID, Nothing)
            End If
        End If
    End Sub

    Private Sub FrmAssistantClassEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases only a lock this form took: never in add mode, and never when the type was
        ' locked by someone else.
        If EditMode <> DBKeyAddOrEdit.Add AndAlso Not DataLocked Then EasyUser.UnLockData("t_SubMesType", FTypeID)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim TypeID As String = Trim(txtTypeID.Text)
        ' The code goes into SQL literals and into the key, so empty codes and codes containing a
        ' space or a quote are refused. For example, "A B" is refused.
        If TypeID = "" OrElse InStr(TypeID, "'") > 0 OrElse InStr(TypeID, " ") > 0 Then
            MsgBox("代码不能为空，也不能带空格、引号之类字符！", MsgBoxStyle.Information, "提示")
            txtTypeID.Focus()
            Exit Sub
        End If
        If Trim(txtName.Text) = "" Then
            MsgBox("名称不能为空！", MsgBoxStyle.Information, "提示")
            txtName.Focus()
            Exit Sub
        End If
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        ' Val turns an empty or non-numeric group value into 0.
        Paras.Add("@ParentID", CInt(Val(ModReportData.CellText(txtParentCode.Value(True)))), SqlDbType.Int)
        Paras.Add("@Name", Trim(txtName.Text), SqlDbType.NVarChar)
        Paras.Add("@NumFormat", Trim(txtNumFormat.Text), SqlDbType.NVarChar)
        ' The list index is stored directly: 0 means pick from the list only, 1 means typing is
        ' also allowed.
        Paras.Add("@Input", cmbInput.SelectedIndex, SqlDbType.Int)
        Paras.Add("@Visible", IIf(chkVisible.Checked, 1, 0), SqlDbType.Bit)
        Paras.Add("@Protect", IIf(chkProtect.Checked, 1, 0), SqlDbType.Bit)
        Paras.Add("@Comment", txtComment.Text, SqlDbType.NVarChar)
        Paras.Add("@TypeID", TypeID, SqlDbType.NVarChar)
        Try
            If EditMode = DBKeyAddOrEdit.Add Then
                ' The uniqueness check runs only when adding, because editing cannot change the
                ' code.
                If Not EasyUser.IsUnique(Cnn, "t_SubMesType", "FTypeID", TypeID, Win.EasyUser.DBKeyAddOrEdit.Add, , , "代码已经存在，请改用其他代码！") Then
                    txtTypeID.Focus()
                    Exit Sub
                End If
                ' A new type is placed last. For example, a highest FIndex of 7 gives 8, and an
                ' empty table gives 1.
                Paras.Add("@Index", CInt(Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_SubMesType")), SqlDbType.Int)
                Cnn.Execute("Insert into t_SubMesType(FParentID,FName,FNumFormat,FInput,FVisible,FProtect,FComment,FTypeID,FIndex,FModiDate) " & _
                            "Values(@ParentID,@Name,@NumFormat,@Input,@Visible,@Protect,@Comment,@TypeID,@Index,getdate())", Paras)
            Else
                Cnn.Execute("Update t_SubMesType Set FParentID=@ParentID,FName=@Name,FNumFormat=@NumFormat,FInput=@Input,FVisible=@Visible," & _
                            "FProtect=@Protect,FComment=@Comment,FModiDate=getdate() Where FTypeID=@TypeID", Paras)
            End If
        Catch ex As Exception
            ' The form stays open with its entries, so the user can correct them and press OK
            ' again.
            MsgBox("保存辅助资料类别出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' OK is returned only after the row was written, and the caller reacts to that result.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
