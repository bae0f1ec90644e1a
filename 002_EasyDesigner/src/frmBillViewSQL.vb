' Displays the SQL that a bill designer generates. On load it builds and shows the main query,
' then adds a tab for each grid found in the designer page, searching nested containers. Choosing
' a tab regenerates and shows that grid's SQL. pForm must be set before the form loads.
Imports Easy.Win
Public Class frmBillViewSQL
    Public pForm As frmBillDesigner

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmBillViewSQL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BuildBaseSQL(pForm)
        txtSQL.Text = pForm.SourceString
        LoadGrid(pForm.Page)
    End Sub
    ''' <summary>
    ''' Walks the container tree recursively, descending into docking tabs, panels, group boxes and
    ''' both halves of split containers.
    ''' </summary>
    Private Sub LoadGrid(ByVal Container As Object)
        Dim Obj As Object
        Dim TabPage As TabPage
        For Each Obj In Container.Controls
            If TypeOf Obj Is EasyGrid Then
                ' An unnamed grid takes its update table name as the tab title.
                TabPage = New TabPage(IIf(Obj.Name = "", Obj.UpdateTableName, Obj.Name))
                ' The grid is kept in Tag so its SQL can be built when the tab is selected.
                TabPage.Tag = Obj
                TabControl1.TabPages.Add(TabPage)
            ElseIf TypeOf Obj Is C1.Win.C1Command.C1DockingTab Then
                For i As Integer = 0 To Obj.TabPages.Count - 1
                    LoadGrid(Obj.TabPages(i))
                Next
            ElseIf TypeOf Obj Is Panel OrElse TypeOf Obj Is GroupBox Then
                LoadGrid(Obj)
            ElseIf TypeOf Obj Is SplitContainer Then
                LoadGrid(Obj.Panel1)
                LoadGrid(Obj.Panel2)
            End If
        Next
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If Not pForm Is Nothing Then
            If TabControl1.SelectedIndex = 0 Then
                txtSQL.Text = pForm.SourceString
            Else
                ' The text is replaced only when BuildGridSQL returns True; otherwise the previous
                ' SQL stays visible.
                If BuildGridSQL(pForm, TabControl1.TabPages(TabControl1.SelectedIndex).Tag) Then
                    txtSQL.Text = TabControl1.TabPages(TabControl1.SelectedIndex).Tag.SourceString
                End If
            End If
        End If
    End Sub
End Class
