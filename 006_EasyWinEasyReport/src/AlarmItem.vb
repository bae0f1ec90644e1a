''' <summary>
''' The list of alarms (t_r_alarm) the user may see, one row each (FAlarmName, FAlarmText).
''' Choosing a row raises AlarmItemSelected with its name; with OpenDetailWhenClick a click also
''' opens the alarm's data (AlarmData) in a window.
''' </summary>
Public Class AlarmItem
    Inherits System.Windows.Forms.UserControl

    Public Class AlarmItemSelectedEventArgs
        Inherits System.EventArgs
        Friend m_AlarmName As String
        Public ReadOnly Property AlarmName() As String
            Get
                Return m_AlarmName
            End Get
        End Property
    End Class

    Public Event AlarmItemSelected(ByVal sender As Object, ByVal e As AlarmItemSelectedEventArgs)

    Friend WithEvents EasyGrid1 As EasyGrid
    ''' <summary>A click opens the alarm's data in a window of its own.</summary>
    Public Property OpenDetailWhenClick As Boolean = True
    Private LastAlarmName As String

    Public Sub New()
        MyBase.New()
        EasyGrid1 = New EasyGrid
        EasyGrid1.Dock = DockStyle.Fill
        EasyGrid1.Name = "EasyGrid1"
        Dim c As EasyGrid.Column = EasyGrid1.Cols.Add()
        c.Name = "FAlarmName" : c.FieldName = "FAlarmName" : c.Caption = "预警" : c.Visible = False
        c = EasyGrid1.Cols.Add()
        c.Name = "FAlarmText" : c.FieldName = "FAlarmText" : c.Caption = "预警" : c.Width = 160
        EasyGrid1.AllowEditing = False
        EasyGrid1.ShowRowNumber = False
        Controls.Add(EasyGrid1)
    End Sub

    ''' <summary>Reads the visible alarms again.</summary>
    Public Sub RefreshAlarms()
        If CnnMain Is Nothing Then Exit Sub
        Dim dt As DataTable = CnnMain.GetDataTable("Select FName as FAlarmName,FText as FAlarmText,FVisibleUsers from t_r_alarm Where FVisible=1 Order by FIndex")
        If dt Is Nothing Then Exit Sub
        ' ";" lets everyone see the alarm; otherwise the user must be one of FVisibleUsers.
        For i As Integer = dt.Rows.Count - 1 To 0 Step -1
            Dim Users As String = EasyFC.IsNull(dt.Rows(i)("FVisibleUsers"), ";", "", False)
            If Users <> ";" AndAlso Users <> "" AndAlso Not EasyUser.CheckEnabled(CnnMain, Users) Then dt.Rows.RemoveAt(i)
        Next
        For i As Integer = 0 To dt.Rows.Count - 1
            If EasyFC.IsNull(dt.Rows(i)("FAlarmText"), "", "", False) = "" Then dt.Rows(i)("FAlarmText") = dt.Rows(i)("FAlarmName")
        Next
        EasyGrid1.Fill(dt)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Not DesignMode Then RefreshAlarms()
    End Sub

    Private Sub RaiseSelected()
        If EasyGrid1.Row < 0 Then Exit Sub
        Dim Args As New AlarmItemSelectedEventArgs
        Args.m_AlarmName = EasyGrid1.Item(Nothing, "FAlarmName") & ""
        LastAlarmName = Args.m_AlarmName
        RaiseEvent AlarmItemSelected(Me, Args)
    End Sub

    Private Sub EasyGrid1_AfterRowColChange(ByVal sender As Object, ByVal e As EasyGrid.AfterRowColChangeEventArgs) Handles EasyGrid1.AfterRowColChange
        If e.NewRow <> e.OldRow Then RaiseSelected()
    End Sub

    Private Sub EasyGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.Click
        If EasyGrid1.Row < 0 Then Exit Sub
        If EasyGrid1.Item(Nothing, "FAlarmName") & "" <> LastAlarmName Then RaiseSelected()
        If OpenDetailWhenClick Then
            Dim f As New Form
            Dim d As New AlarmData
            d.Dock = DockStyle.Fill
            f.Controls.Add(d)
            f.Text = EasyGrid1.Item(Nothing, "FAlarmText") & ""
            f.Size = New System.Drawing.Size(640, 480)
            f.Show()
        End If
    End Sub
End Class
