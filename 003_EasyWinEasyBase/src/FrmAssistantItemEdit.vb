' Adds or edits one auxiliary-data item, a row in t_submessage, under the category given by
' FTypeID. The caller sets FTypeID, FItemID and EditMode before the form loads. Load reads the
' category's code format, display name and input style from t_submestype, and in edit mode it also
' reads the item's code and name. The OK button checks the input, then resolves the code and, when
' adding, a new FID through GetDBKey. It raises a before-save hook, writes the row in a
' transaction, and raises an after-save hook that can undo the write.
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.Controls

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class FrmAssistantItemEdit
    ''' <summary>
    ''' The category key is passed through SQLEncode into every query, and it limits the name and
    ''' code checks to this category.
    ''' </summary>
    Public FTypeID As String '类别ID
    ''' <summary>
    ''' In edit mode this selects the row to load and update; in add mode the OK handler replaces it
    ''' with a newly generated FID.
    ''' </summary>
    Public FItemID As Integer '项目ID
    Public EditMode As DBKeyAddOrEdit '编辑模式
    ''' <summary>
    ''' This is the code format passed to GetDBKey, and it falls back to "##" when the category has
    ''' none.
    ''' </summary>
    Private FFormat As String '编号格式
    Private FName As String '名称

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmAssistantItemEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetFormLanguage("Basic.FrmAssistantItemEdit", Me)
        EasyUser.SetSkin(Me)
        ' When the category row is missing, FFormat and FName stay unset, so the title shows only
        ' "--" and the mode text.
        Dim row As DataRow = CnnMain.GetSingleRow("Select FName,FNumFormat,FInput From t_submestype Where FTypeID='" & EasyFC.SQLEncode(FTypeID) & "'")
        If row IsNot Nothing Then
            FFormat = Trim(EasyFC.IsNull(row("FNumFormat"), "", "", False))
            If FFormat = "" Then FFormat = "##"
            FName = EasyUser.GetLanguageText("t_SubMesType." & FTypeID, 1, Trim(row("FName")))
            ' An FInput value of 2 makes the name box multiline and the form taller, and the KeyUp
            ' handler then leaves Enter to that box.
            If row("FInput") = 2 Then
                txtName.Multiline = True
                txtName.ScrollBars = ScrollBars.Both
                Me.Height = 230
            End If
        End If
        If EditMode = DBKeyAddOrEdit.Add Then  '新增代码
            Me.Text = FName & "--" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAdd", "新增")
            ' The localized "auto" text is also what LostFocus restores and what the OK handler
            ' passes to GetDBKey as the code.
            txtCode.Text = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")
        Else  '修改代码
            Me.Text = FName & "--" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strEdit", "修改")
            ' When no row matches, both boxes stay empty, and OK rejects them as blank.
            row = CnnMain.GetSingleRow("Select FTypeID,FID,FCode,FName from t_submessage where FID=" & FItemID)
            If row IsNot Nothing Then
                txtCode.Text = row("FCode")
                txtName.Text = row("FName")
            End If
        End If
        ' Selecting all lets the first keystroke replace the placeholder or the current code.
        txtCode.SelectAll()
    End Sub

    Private Sub tlbCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbCancel.Click
        Me.Close()
    End Sub

    Private Sub tlbOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbOk.Click

        '检查代码是否为空，名称是否为空
        If Trim(txtCode.Text) = "" Then
            MsgBox(EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt1", "请输入代码！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtCode.Focus()
            Exit Sub
        End If
        If Trim(txtName.Text) = "" Then
            MsgBox(EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt2", "请输入名称！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtName.Focus()
            Exit Sub
        End If
        Dim mFCode As String
        If EditMode = DBKeyAddOrEdit.Add Then  '新增代码
            ' A new name must not already exist within the same category, and a False result stops
            ' the save with IsUnique's message.
            If EasyUser.IsUnique(CnnAccount, "t_submessage", "FName", txtName.Text, EditMode, "", "FTypeID='" & EasyFC.SQLEncode(FTypeID) & "'", EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt3", "该") & FName & EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt4", "已存在！"), DBKeyDataType.String) = False Then Exit Sub
            mFCode = EasyUser.GetDBKey("t_submessage", "FCode", DBKeyDataType.String, txtCode.Text, FFormat, "", False, True, DBKeyAddOrEdit.Add, "", "FTypeID='" & EasyFC.SQLEncode(FTypeID) & "'", "", "此代码已使用！")
        Else
            ' The current row is excluded with FID<>FItemID, so keeping the item's own name passes
            ' the check.
            If EasyUser.IsUnique(CnnAccount, "t_submessage", "FName", txtName.Text, EditMode, "", "FTypeID='" & EasyFC.SQLEncode(FTypeID) & "' And FID<>" & FItemID, EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt3", "该") & FName & EasyUser.GetLanguageText("Basic.FrmAssistantItemEdit.Prompt4", "已存在！"), DBKeyDataType.String) = False Then Exit Sub
            mFCode = EasyUser.GetDBKey("t_submessage", "FCode", DBKeyDataType.String, txtCode.Text, FFormat, "", False, True, DBKeyAddOrEdit.Edit, "", "FID<>" & FItemID & " And FTypeID='" & EasyFC.SQLEncode(FTypeID) & "'", "", "此代码已使用！")
        End If
        ' An empty result from GetDBKey means the code was refused, so focus returns to the code
        ' box and nothing is written.
        If mFCode = "" Then
            txtCode.Focus()
            Exit Sub
        End If
        If EditMode = DBKeyAddOrEdit.Add Then  '新增代码
            '生成编码
            FItemID = Val(EasyUser.GetDBKey("t_submessage", "FID", DBKeyDataType.Numeric, EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动"), "", "", False, True, DBKeyAddOrEdit.Add, "", "", 1, "此代码已使用！"))
            If FItemID = 0 Then Exit Sub
        End If
        '******************************************保存之前***********************************************

        Dim pea As New EventHandler.AssistantSaveEventArgs
        pea.TypeID = FTypeID
        pea.ItemID = FItemID
        pea.EditMode = EditMode
        ' This hook runs before the transaction begins, so setting Cancel ends the save with
        ' nothing written.
        IEventHandler._AssistantBeforeSave(pea)
        If pea.Cancel Then
            pea = Nothing
            Exit Sub
        Else
            pea = Nothing
        End If
        ' A transaction is only begun when none is already open, and commit and rollback both
        ' depend on TransBegined.
        If CnnMain.TransBegined = False Then CnnMain.BeginTrans()
        Try
            If EditMode = DBKeyAddOrEdit.Add Then  '新增代码
                CnnMain.Execute("INSERT INTO t_SubMessage (FID,FName,FCode,FTypeID,FDisabled)  VALUES (" & FItemID & ",'" & EasyFC.SQLEncode(Trim(txtName.Text)) & "', '" & EasyFC.SQLEncode(mFCode) & "','" & EasyFC.SQLEncode(FTypeID) & "',0)")
                EasyUser.WriteOperateLog("新增辅助资料" & FName & "：" & Trim(txtName.Text) & "，内码：" & FItemID, 0)
            Else
                ' FID and FTypeID are written back with their own values, so in effect only the
                ' name and the code change.
                CnnMain.Execute("Update t_submessage set FID=" & FItemID & ",FName='" & EasyFC.SQLEncode(Trim(txtName.Text)) & "',FCode='" & EasyFC.SQLEncode(mFCode) & "',FTypeID='" & EasyFC.SQLEncode(FTypeID) & "' where FID=" & FItemID)
                EasyUser.WriteOperateLog("修改辅助资料" & FName & "：" & Trim(txtName.Text) & "，内码：" & FItemID, 0)
            End If
            '******************************************保存之后***********************************************
            Dim pea1 As New EventHandler.AssistantSaveEventArgs
            pea1.TypeID = FTypeID
            pea1.ItemID = FItemID
            pea1.EditMode = EditMode
            ' This hook runs inside the open transaction, so a Cancel rolls back the insert or
            ' update and the form stays open.
            IEventHandler._AssistantAfterSave(pea1)
            If pea1.Cancel Then
                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            Else
                If CnnMain.TransBegined Then CnnMain.CommitTrans()
                ' EditItemID is set only after the commit, so it holds the ID of the saved item.
                EditItemID = FItemID
                Me.Close()
            End If
            pea1 = Nothing
        Catch ex As Exception
            ' Any error from the write, the log or the hook rolls back the transaction and keeps
            ' the form open.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            MsgBox("数据保存出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub


    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
        ' Clearing the code box and leaving it puts back the "auto" placeholder, so the empty-code
        ' prompt is reached only if the box is cleared again before OK.
        If Trim(txtCode.Text) = "" Then txtCode.Text = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")
    End Sub

    Private Sub FrmAssistantItemEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus to the next control, wrapping at the end, except in the multiline
            ' name box, where it is left to the box.
            If Not (Me.ActiveControl Is txtName AndAlso txtName.Multiline) Then Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub
End Class
