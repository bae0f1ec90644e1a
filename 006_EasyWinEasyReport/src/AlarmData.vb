' Shows the rows behind one alarm. When an alarm is picked, its definition is read from t_r_alarm,
' the grid is built from the linked query, and an optional extra filter is merged in. The first
' "@" in the filter, and in the final SQL, is replaced by a locally stored number before the grid
' retrieves. Load must run first, because it gives the grid its connection. The buttons print the
' result, open the document or item behind the current row, edit the grid layout and search it.
' Language and skin changes are re-applied through the shared user event handler.
Option Explicit On

Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.FC.ModMain
Imports Easy.Win.DB.ADODB.ModData
Imports Easy.Win.EasyBase.ModMain
Imports Easy.Win.EasyPrint.ModMain
Imports Easy.Win.EasyUser.ModMain
Imports Easy.Win.MiriBex.ModMain
Imports Easy.Win.EasyReport.ModMain
Imports Easy.Win.EasyWhere.ModMain

Public Class AlarmData

    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    ''' <summary>
    ''' Releases the alarm list control and drops the event handler reference, so no more language
    ''' or skin events reach this form.
    ''' </summary>
    Private Sub AlarmData_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.AlarmItem1.Dispose()
        Me.UserEvent = Nothing
    End Sub

    Private Sub AlarmData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no main connection the form stays unskinned and unwired, and the grid has no
        ' connection.
        If CnnMain Is Nothing Then Exit Sub
        EasyUser.SetSkin(Me)
        EasyUser.SetObjectLanguage("Report.frmAlarm", Me)
        Me.UserEvent = EasyUser.EventHandler

        Me.AlarmItem1.EasyGrid1.HighLight = EasyGrid.HighLightEnum.Always
        Me.AlarmItem1.EasyGrid1.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light

        Me.Grid.Connection = CnnMain

    End Sub

    Private Sub AlarmItem1_AlarmItemSelected(ByVal sender As System.Object, ByVal e As Easy.Win.EasyReport.AlarmItem.AlarmItemSelectedEventArgs) Handles AlarmItem1.AlarmItemSelected
        Dim dr As DataRow, t_Num As Double, sSql As String, vpos As Integer
        Dim sWhere As String
        dr = CnnMain.GetSingleRow("Select * from t_r_alarm Where FName='" & EasyFC.SQLEncode(e.AlarmName) & "'")
        If dr Is Nothing Then Exit Sub
        ' A query type of -1 means the alarm has no query, and the grid is emptied instead.
        If dr!FQueryType <> -1 Then
            MiriBex.ContructGrid(dr!FQueryID, Me.Grid, dr!FQueryType, 0)
            ' Layout is saved per alarm under the key "Alarm-" plus the alarm name. Print and grid
            ' setup use the same key.
            EasyUser.ReadGridSetting(Me.Grid, "Alarm-" & Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmName"))

            sSql = Me.Grid.SourceString
            ' Val turns a non-numeric stored value into 0.
            t_Num = Val(EasyUser.ReadLocalValue(dr!FInVariable, dr!FInVariableDefault))
            If dr!FAttachFilter <> "" Then
                sWhere = dr!FAttachFilter
                ' Only the first "@" is replaced. For example, filter "FQty<@" with a stored value
                ' of 5 becomes "FQty<5".
                vpos = InStr(sWhere, "@")
                If vpos > 0 Then
                    ' Without a variable name the method stops here, and the grid is built but
                    ' never retrieved.
                    If dr!FInVariable = "" Then Exit Sub
                    sWhere = Strings.Left(sWhere, vpos - 1) & CStr(t_Num) & Mid(sWhere, vpos + 1)
                    ' The first "@" in the base SQL is removed as a single character, so the check
                    ' further down does not see it.
                    vpos = InStr(sSql, "@")
                    If vpos > 0 Then
                        sSql = Strings.Left(sSql, vpos - 1) & Mid(sSql, vpos + 1)
                    End If
                End If
                ' Everything from ORDER onward is cut off because the filter is appended at the
                ' end, so the query's sort is lost.
                vpos = EasyWhere.FindSQLWord(sSql, "order")
                If vpos > 0 Then sSql = Strings.Left(sSql, vpos - 1)
                vpos = EasyWhere.FindSQLWhere(sSql)
                ' For example, "Select * from T" plus "FQty<5" gives "Select * from T Where
                ' FQty<5". If a WHERE already exists, " And " is used instead.
                sSql = sSql & IIf(vpos > 0, " And ", " Where ") & sWhere
            End If
            ' Handles the first remaining "@". It is deleted when the alarm has no variable name,
            ' otherwise it is replaced by the number.
            vpos = InStr(sSql, "@")
            If vpos > 0 Then
                If dr!FInVariable = "" Then
                    sSql = Strings.Left(sSql, vpos - 1) & Mid(sSql, vpos + 1)
                Else
                    sSql = Strings.Left(sSql, vpos - 1) & CStr(t_Num) & Mid(sSql, vpos + 1)
                End If
            End If
            Me.Grid.SourceString = sSql
            Me.Grid.Retrieve()
        Else
            Me.Grid.Reset()
            Me.Grid.Cols.Clear()
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Printing needs a selected alarm. Yes previews, No prints directly, and Cancel does
        ' nothing.
        If Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmName") <> "" Then
            Select Case MsgBox(EasyUser.GetLanguageText("Report.frmMessageMgr.String.String1", "是否进行打印预览？"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case MsgBoxResult.Yes
                    EasyPrint.Preview("Alarm-" & Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmName"), Me.Grid, Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmText"))
                Case MsgBoxResult.No
                    EasyPrint.Print("Alarm-" & Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmName"), Me.Grid, Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmText"))
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' A negative row means there is no current row.
        If Me.Grid.Row < 0 Then Exit Sub

        ' Each column is checked for existence before it is read. A document link wins over a
        ' basic item link.
        If Me.Grid.Cols.IndexOf("FBillType") >= 0 AndAlso Me.Grid.Item(Nothing, "FBillType") <> "" AndAlso _
        Me.Grid.Cols.IndexOf("FBillID") >= 0 AndAlso Me.Grid.Item(Nothing, "FBillID") > 0 Then
            MiriBex.ShowBill(Me.Grid.Item(Nothing, "FBillType"), Easy.Win.MiriBex.FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Edit, Me.Grid.Item(Nothing, "FBillID"))
        ElseIf Me.Grid.Cols.IndexOf("FItemClassID") >= 0 AndAlso Me.Grid.Item(Nothing, "FItemClassID") <> "" AndAlso _
        Me.Grid.Cols.IndexOf("FID") >= 0 AndAlso Me.Grid.Item(Nothing, "FID") > 0 Then
            EasyBase.BasicItemEdit(Me.Grid.Item(Nothing, "FItemClassID"), Me.Grid.Item(Nothing, "FID"), , False)
        End If

    End Sub

    Private Sub btnGridSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridSet.Click
        EasyUser.GridSet(Me.Grid, "Alarm-" & Me.AlarmItem1.EasyGrid1.Item(Nothing, "FAlarmName"))
    End Sub

    Private Sub UserEvent_LanguageChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        EasyUser.SetObjectLanguage("Report.frmAlarm", Me)
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' The search dialog is modal and is disposed once it closes.
        Dim f As New Easy.Win.EasyBase.frmPointFind
        f.Grid = Me.Grid
        f.ShowDialog()
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        ' A double-click reuses the Open button logic.
        btnOpen_Click(Me.btnOpen, e)
    End Sub
End Class
