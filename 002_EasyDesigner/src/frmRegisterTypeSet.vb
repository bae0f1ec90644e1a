Public Class frmRegisterTypeSet

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim RegisterType As Int16
        If MsgBox("确定将本系统设置为选定的注册认证方式？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            ' Select Case True takes the first checked button. If none is checked, RegisterType
            ' keeps its default of 0.
            Select Case True
                Case RadioButton1.Checked
                    RegisterType = 0
                Case RadioButton2.Checked
                    RegisterType = 1
                Case RadioButton3.Checked
                    RegisterType = 2
                Case RadioButton4.Checked
                    RegisterType = 3
                Case RadioButton5.Checked
                    RegisterType = 4
                Case RadioButton6.Checked
                    RegisterType = 5
            End Select

            ModMain.EasyUser.SavePublicValue("@@RegisterType", RegisterType)

            Me.Close()

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub frmRegisterTypeSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ServerID As String
        Dim RegisterType As Double
        ' Val turns a non-numeric stored value into 0, which selects the first option. A number
        ' outside 0 to 5 leaves every button unchecked.
        RegisterType = Val(ModMain.EasyUser.ReadPublicValue("@@RegisterType", 0))
        If RegisterType = 0 Then
            RadioButton1.Checked = True
        ElseIf RegisterType = 1 Then
            RadioButton2.Checked = True
        ElseIf RegisterType = 2 Then
            RadioButton3.Checked = True
        ElseIf RegisterType = 3 Then
            RadioButton4.Checked = True
        ElseIf RegisterType = 4 Then
            RadioButton5.Checked = True
        ElseIf RegisterType = 5 Then
            RadioButton6.Checked = True
        End If
        ServerID = ModMain.EasyUser.GetServerID()
        txtServerID.Text = ServerID
    End Sub

    ''' <summary>
    ''' Only these two buttons raise this handler. Moving from either of them to another option
    ''' unchecks it, which fires the event and hides the fields. Moving between the other options
    ''' needs no update, because the fields are already hidden.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        lblServerID.Visible = RadioButton1.Checked Or RadioButton2.Checked
        txtServerID.Visible = lblServerID.Visible
    End Sub
End Class
