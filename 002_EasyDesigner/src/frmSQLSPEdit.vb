''' <summary>
''' Editor of a SQL Server programmable object: a stored procedure (_Type 0), a function (1), a
''' trigger (2) or a view (3). With _Name it shows the object's text (sp_helptext) and replaces
''' the object by the edited text; without, it creates a new one from the text. Returns OK when
''' the text ran.
''' </summary>
Public Class frmSQLSPEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>0 procedure, 1 function, 2 trigger, 3 view (the tab order of frmSQLSPMgr).</summary>
    Friend _Type As Integer
    ''' <summary>The object edited; empty for a new one.</summary>
    Friend _Name As String

    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Private Shared ReadOnly TypeNames() As String = {"存储过程", "函数", "触发器", "视图"}
    Private Shared ReadOnly DropWords() As String = {"procedure", "function", "trigger", "view"}

    Public Sub New()
        Me.txtSQL = ModReportData.NewMemo(400)
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSQL.WordWrap = False
        Me.txtSQL.AcceptsTab = True
        Me.txtSQL.Location = New System.Drawing.Point(8, 8)
        Me.txtSQL.Size = New System.Drawing.Size(684, 400)
        Me.txtSQL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Controls.Add(Me.txtSQL)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, 412, 700)
        Me.btnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.AcceptButton = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
    End Sub

    Private Sub frmSQLSPEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TypeName As String = TypeNames(Math.Max(0, Math.Min(3, _Type)))
        If _Name = "" Then
            Me.Text = "新建" & TypeName
            Me.txtSQL.Text = "CREATE " & UCase(DropWords(Math.Max(0, Math.Min(3, _Type)))) & " "
        Else
            Me.Text = "修改" & TypeName & "【" & _Name & "】"
            ' sp_helptext returns the text in several rows; joined in order they give the whole text.
            Dim Text As New System.Text.StringBuilder
            For Each Row As DataRow In Cnn.GetDataTable("sp_helptext '" & Replace(_Name, "'", "''") & "'").Rows
                Text.Append(Row(0))
            Next
            Me.txtSQL.Text = Replace(Replace(Text.ToString, vbCrLf, vbLf), vbLf, vbCrLf)
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(txtSQL.Text) = "" Then Exit Sub
        Cnn.BeginTrans()
        Try
            ' An edited object is dropped and created again from its new text, in one transaction.
            If _Name <> "" Then Cnn.Execute("drop " & DropWords(Math.Max(0, Math.Min(3, _Type))) & " [" & Replace(_Name, "]", "]]") & "]")
            Cnn.Execute(txtSQL.Text)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("执行出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
