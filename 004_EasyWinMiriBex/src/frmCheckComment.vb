' Shows a check-comment dialog where the user types comments or picks them from a list, and the
' button pressed becomes the DialogResult (OK, No or Cancel) for the caller to read. On load, the
' caption and button labels come from t_m_command and t_m_chkexpand rows keyed by TemplateID and
' Level, so both fields must be set before the form is shown. If no basic table is configured, the
' picker is hidden and the text box grows into its space.
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.Input

Friend Class frmCheckComment
    Friend TemplateID As String 'MiriBex模板ID
    Friend Level As Integer     '调用批注窗体的按自已权限时的级别

    Private Sub cmbComments_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbComments.ValueChanged
        ' Each picked value goes on a new line, and an empty box gets no leading break: with "A"
        ' in the box, picking "B" gives "A", CRLF, "B".
        txtComment.Text = txtComment.Text & IIf(txtComment.Text <> "", vbCrLf, "") & e.NewValue

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNO.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub frmCheckComment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The command name is "cmdCheck" followed by Level, so Level 2 looks up cmdCheck2. Single
        ' quotes in TemplateID are doubled to keep the SQL literal intact.
        Dim sTemp As String = CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck" & Level & "'")
        If sTemp <> "" Then
            Me.Text = sTemp
        End If
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Bill.frmCheckComment", Me)
        Dim crExpand As DataRow = CnnMain.GetSingleRow("Select FReturnSupport,FChkCmtBasicTable,FOKCommandText,FReturnCommandText from t_m_chkexpand Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FLevel=" & Level)
        If crExpand.Item("FChkCmtBasicTable") <> "" Then
            cmbComments.TableName = crExpand.Item("FChkCmtBasicTable")
        Else
            cmbComments.Visible = False
            ' The text box is stretched so its bottom lands where the hidden picker's bottom was.
            ' For example, text top 10, picker top 100 and picker height 20 give a height of 110.
            txtComment.Height = cmbComments.Top + cmbComments.Height - txtComment.Top
        End If
        If crExpand.Item("FOKCommandText") <> "" Then
            ' Adding "(&O)" gives the relabelled button an Alt+O mnemonic; "(&N)" below does the
            ' same for No.
            btnOK.Text = crExpand.Item("FOKCommandText") & "(&O)"
        End If
        If crExpand.Item("FReturnCommandText") <> "" Then
            btnNO.Text = crExpand.Item("FReturnCommandText") & "(&N)"
        End If
        ' FReturnSupport is converted to Boolean, and it decides whether the No button is offered
        ' at all.
        btnNO.Visible = crExpand.Item("FReturnSupport")

        crExpand.Table.Dispose()
        crExpand = Nothing

    End Sub
End Class
