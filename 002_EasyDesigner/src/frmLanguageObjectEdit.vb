Imports Easy.Win
Imports Easy.Win.EasyUser

Public Class frmLanguageObjectEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Fields set by the caller before showing the form. EditMode chooses between the insert and
    ''' update paths in btnOK_Click, and Key is the original key used to find the row when editing.
    ''' On success, Key, Name and ObjectName are overwritten with the trimmed saved values so the
    ''' caller can read them back.
    ''' </summary>
    Friend EditMode As DBKeyAddOrEdit
    Friend Parent As String
    Friend Key As String
    Friend Name As String
    Friend ObjectType As String
    Friend ObjectName As String
    Friend Detail As Boolean
    Friend DefaultName As String

    Private Sub frmObjectEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In Add mode the key is prefilled as Parent plus "." plus DefaultName, so Parent "Main"
        ' and DefaultName "Title" give "Main.Title". In edit mode the name and object name are
        ' read from t_LanguageObject by the original Key in two separate queries.
        If EditMode = DBKeyAddOrEdit.Add Then
            txtKey.Text = Parent & "." & DefaultName
            txtName.Text = ObjectType
            Text = "添加" & ObjectType
        Else
            txtKey.Text = Key
            txtName.Text = Cnn.GetSingleValue("Select FName from t_LanguageObject Where FKey='" & SQLEncode(Key) & "'")
            txtObjectName.Text = Cnn.GetSingleValue("Select FObjectName from t_LanguageObject Where FKey='" & SQLEncode(Key) & "'")
            Text = "修改" & ObjectType
        End If
        ' For string and folder object types the object name box is disabled. For property types
        ' the label changes, and when adding, the object name defaults to DefaultName.
        If ObjectType = "字符串" Or ObjectType = "文件夹" Then
            txtObjectName.Enabled = False
        ElseIf ObjectType = "属性" Then
            lblObjectName.Text = "属性名称："
            If EditMode = DBKeyAddOrEdit.Add Then
                txtObjectName.Text = DefaultName
            End If
        End If
        txtParent.Text = Parent
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Index As Integer
        Dim LanguageName As String
        ' Checks run in order and stop at the first failure, focusing the box at fault: an empty
        ' key, a single quote in the parent, key or object name, then a non-empty parent that has
        ' no row in t_LanguageObject.
        If Trim(txtKey.Text) = "" Then
            MsgBox("必须指定代码！", MsgBoxStyle.Exclamation, "提示")
            txtKey.Focus()
            Exit Sub
        ElseIf InStr(txtParent.Text, "'") > 0 Then
            MsgBox("上级对象中出现非法字符！", MsgBoxStyle.Exclamation, "提示")
            txtParent.Focus()
            Exit Sub
        ElseIf InStr(txtKey.Text, "'") > 0 Then
            MsgBox("代码中出现非法字符！", MsgBoxStyle.Exclamation, "提示")
            txtKey.Focus()
            Exit Sub
        ElseIf InStr(txtObjectName.Text, "'") > 0 Then
            MsgBox("对象名称中出现非法字符！", MsgBoxStyle.Exclamation, "提示")
            txtObjectName.Focus()
            Exit Sub
        ElseIf Trim(txtParent.Text) <> "" AndAlso Cnn.GetSingleValue("Select count(*) from t_LanguageObject Where FKey='" & Trim(txtParent.Text) & "'") = 0 Then
            MsgBox("上级对象不存在！", MsgBoxStyle.Exclamation, "提示")
            txtParent.Focus()
            Exit Sub
        End If
        If EditMode = DBKeyAddOrEdit.Add Then
            If Cnn.GetSingleValue("Select count(*) from t_LanguageObject Where FKey='" & Trim(txtKey.Text) & "'") > 0 Then
                MsgBox("指定的对象已经注册！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            ' A property's object name must be unique among the siblings under the same parent.
            If ObjectType = "属性" AndAlso Cnn.GetSingleValue("Select count(*) from t_LanguageObject Where FParent='" & Trim(txtParent.Text) & "' And FObjectName='" & Trim(txtObjectName.Text) & "'") > 0 Then
                MsgBox("指定的属性已经注册！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            Cnn.BeginTrans()
            Try
                ' Index places the new object after its siblings: with three rows under the parent
                ' it becomes 4. It is computed inside the transaction together with the insert.
                Index = Cnn.GetSingleValue("Select Count(*)+1 from t_LanguageObject Where FParent='" & Trim(txtParent.Text) & "'")
                Cnn.Execute("Insert Into t_LanguageObject(FParent,FKey,FName,FObjectType,FObjectName,FIndex,FDetail)Values('" & _
                    Trim(txtParent.Text) & "','" & Trim(txtKey.Text) & "','" & SQLEncode(Trim(txtName.Text)) & "','" & SQLEncode(ObjectType) & "','" & Trim(txtObjectName.Text) & "'," & _
                    Index & "," & IIf(Detail, 1, 0) & ")")
                ' A non-empty name is also stored as text for one language, taken with the default
                ' language first, otherwise the lowest FIndex. If no language type exists, this
                ' step is skipped.
                If Trim(txtName.Text) <> "" Then
                    LanguageName = Cnn.GetSingleValue("Select top 1 FLanguageName from t_LanguageType Order by FIsDefault desc,FIndex")
                    If LanguageName <> "" Then
                        Cnn.Execute("Insert Into t_LanguageData(FKey,FLanguageName,FText)Values('" & Trim(txtKey.Text) & "','" & _
                            SQLEncode(LanguageName) & "','" & SQLEncode(txtName.Text) & "')")
                    End If
                End If
                Cnn.CommitTrans()
            Catch ex As Exception
                ' A failure rolls back both inserts and leaves the dialog open with its fields
                ' unchanged.
                Cnn.RollbackTrans()
                MsgBox("注册错误！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
        Else
            ' The edited key may stay equal to the current one but must not match another object's
            ' key.
            If Cnn.GetSingleValue("Select count(*) from t_LanguageObject Where FKey='" & Trim(txtKey.Text) & "' And FKey<>'" & SQLEncode(Key) & "'") > 0 Then
                MsgBox("指定的对象已经注册！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            Cnn.BeginTrans()
            Try
                Cnn.Execute("Update t_LanguageObject set FParent='" & Trim(txtParent.Text) & "',FKey='" & Trim(txtKey.Text) & _
                    "',FName='" & SQLEncode(Trim(txtName.Text)) & "',FObjectName='" & Trim(txtObjectName.Text) & "' Where FKey='" & SQLEncode(Key) & "'")
                ' Language text rows follow the renamed key. When the key changes, children's
                ' FParent values are repointed so they stay attached to this object.
                Cnn.Execute("Update t_LanguageData set FKey='" & Trim(txtKey.Text) & "' Where FKey='" & SQLEncode(Key) & "'")
                If Trim(txtKey.Text) <> Key Then
                    Cnn.Execute("Update t_LanguageObject set FParent='" & Trim(txtKey.Text) & "' Where FParent='" & SQLEncode(Key) & "'")
                End If
                Cnn.CommitTrans()
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("注册错误！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
        End If
        ' Reached only after a commit, so the caller sees the values that were actually saved.
        Key = Trim(txtKey.Text)
        Name = Trim(txtName.Text)
        ObjectName = Trim(txtObjectName.Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing without OK leaves the fields as they were and DialogResult not set to OK.
        Me.Close()
    End Sub

End Class
