' Lets the user reorder the help-directory entries that share one system, form, topic and parent,
' and then saves that order. The caller sets the four Friend fields before the form loads. On
' load, the grid is filled in FIndex order, and each row keeps its FID. The move buttons shift the
' current row, and OK writes each row's position back as FIndex.
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Friend Class frmHelpDirSort
    Friend SystemName As String
    Friend FormName As String
    Friend TopicName As String
    Friend ParentID As String
    ''' <summary>
    ''' Chosen by login mode in Load and reused by btnOK_Click.
    ''' </summary>
    Dim Cnn As EasyDBConnection
    Private Sub frmHelpDirSort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_LoginForm = LoginFormEnum.UserDB Then
            Cnn = m_Cnn
        Else
            Cnn = m_CnnAccount
        End If
        SetSkin(Me, ModSkin.Skin)
        SetFormLanguage("User.frmHelpDirSort", LanguageName, Me)

        Dim Dt As DataTable
        ' Single quotes are doubled so values containing apostrophes still match.
        Dt = Cnn.GetDataTable("Select FID,FName from t_help_dir Where FSystem='" & Replace(SystemName, "'", "''") & "' And FFormName='" & Replace(FormName, "'", "''") & "' And FTopic='" & Replace(TopicName, "'", "''") & "' And FParentID='" & Replace(ParentID, "'", "''") & "' Order By FIndex")
        For Each Dr As DataRow In Dt.Rows
            With EasyGrid1.Rows.Add
                .Item(0) = Dr("FName")
                ' The FID stays with the row through moves, so OK updates the right record.
                .Tag = Dr("FID")
            End With
        Next
        EasyGrid1.ScrollToRow(0)

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For I As Integer = 0 To Me.EasyGrid1.Rows.Count - 1
            ' FIndex becomes the row's current position; swapping rows 1 and 2 stores FIndex 2 and
            ' 1.
            Cnn.Execute("Update t_help_dir set FIndex=" & I & " Where FID='" & Me.EasyGrid1.Rows(I).Tag & "'")
        Next

        ' The OK result tells the caller the order was saved; Cancel closes without writing.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Stops the first row from being moved above index 0.
        If Me.EasyGrid1.Row > 0 Then
            Me.EasyGrid1.Rows.Move(Me.EasyGrid1.Row, Me.EasyGrid1.Row - 1)
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        ' Stops the last row from being moved past the end.
        If Me.EasyGrid1.Row < Me.EasyGrid1.Rows.Count - 1 Then
            Me.EasyGrid1.Rows.Move(Me.EasyGrid1.Row, Me.EasyGrid1.Row + 1)
        End If
    End Sub
End Class
