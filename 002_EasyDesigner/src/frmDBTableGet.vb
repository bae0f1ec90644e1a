''' <summary>
''' Lists the user tables of the database picked by SystemID and lets the user choose one to
''' register. The caller sets SystemID before showing the form. Load fills the combo only for
''' SqlClient connections. OK rejects a blank choice or a table already in t_CustomTable for that
''' system, then checks on the source database that the table exists before closing with OK.
''' Connections other than ModMain.Cnn are closed and disposed after each use.
''' </summary>
Public Class frmDBTableGet

    ''' <summary>
    ''' Picks the source connection in Load and scopes the duplicate-registration check in OK.
    ''' </summary>
    Friend SystemID As Integer

    Private Sub frmDBTableGet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Cnn As Easy.Win.EasyDBConnection
        Cnn = EasyUser.BuildSrcConnection(ModMain.Cnn, SystemID)
        ' For any other connection type no query runs and the table list stays empty.
        If Cnn.ConnectionType = Win.EasyDBConnection.ConnectionTypeEnum.SqlClient Then
            Try
                Cnn.Open()
                ' An xtype of 'U' keeps only user tables in the list.
                Dim dtTable As DataTable = Cnn.GetDataTable("Select name from sysobjects Where xtype='U' Order by name")
                For Each dr As DataRow In dtTable.Rows
                    Me.cmbTable.Items.Add(dr("name"))
                Next
                dtTable.Dispose()
                dtTable = Nothing
                ' The program's own database (SystemID 0) is the designer's main connection, which stays open.
                If Cnn IsNot ModMain.Cnn Then Cnn.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        If Cnn IsNot ModMain.Cnn Then Cnn.Dispose()
        Cnn = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.cmbTable.Text = "" Then
            MsgBox("请选择表！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Me.cmbTable.Focus()
            Exit Sub
        End If
        ' The name goes through SQLEncode before it is placed in the quoted literal. A count above
        ' zero means this system already registered it.
        If ModMain.Cnn.GetSingleValue("Select count(*) from t_CustomTable Where FSystemID=" & SystemID & " And FSQLTableName='" & Win.EasyFC.SQLEncode(Me.cmbTable.Text) & "'") > 0 Then
            MsgBox("表【" & Me.cmbTable.Text & "】已经注册！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            Me.cmbTable.Focus()
            Exit Sub
        End If
        Dim Cnn As Easy.Win.EasyDBConnection
        Cnn = EasyUser.BuildSrcConnection(ModMain.Cnn, SystemID)
        Try
            Cnn.Open()
            If Cnn.TableExists(Me.cmbTable.Text) Then
                ' The dialog returns OK only when the table is found. Otherwise it stays open for
                ' another choice.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox("表【" & Me.cmbTable.Text & "】不存在！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                Me.cmbTable.Focus()
            End If
            If Cnn IsNot ModMain.Cnn Then Cnn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If Cnn IsNot ModMain.Cnn Then Cnn.Dispose()
        Cnn = Nothing
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
