''' <summary>
''' 动态样式：行或单元格(Type)的动态样式表达式 DynamicStyleExpress，Tab 分隔的(条件, 说明, 样式串)三元组，
''' 每行一组；条件是网格的表达式，样式串是 CellStyle 的样式字符串(如 BackColor:Red;)。
''' </summary>
Friend Class frmGridDynStyleMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Put in front of the caption text when the form loads.
    ''' </summary>
    Friend Type As String = ""
    ''' <summary>
    ''' Read in Load to fill the grid, and replaced by the grid's contents only when OK is clicked.
    ''' </summary>
    Friend DynamicStyleExpress As String = ""
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView : Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom : Me.Panel1.Height = 38
        Me.btnOK.SetBounds(8, 6, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(89, 6, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOK, Me.btnCancel})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Grid.Columns.Add("FCondition", "条件")
        Me.Grid.Columns.Add("FDescript", "说明")
        Me.Grid.Columns.Add("FStyle", "样式")
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(560, 300)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.CancelButton = Me.btnCancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmGridDynStyleMgr"
        Me.Text = "动态样式"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmGridDynStyleMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Type & GetLanguageText("User.frmGridDynStyleMgr", "动态样式")
        Dim Express As String = DynamicStyleExpress & ""
        ' Band takes the values 1, 4, 7 and so on, so each step reads one condition, description
        ' and style triple.
        For Band As Integer = 1 To EasyFC.GetSubStringN(Express, vbTab) Step 3
            If EasyFC.GetSubString(Express, vbTab, Band) <> "" Then
                Grid.Rows.Add(EasyFC.GetSubString(Express, vbTab, Band), EasyFC.GetSubString(Express, vbTab, Band + 1), EasyFC.GetSubString(Express, vbTab, Band + 2))
            End If
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Commits any cell still being edited, so its value is included in the saved text.
        Grid.EndEdit()
        Dim Parts As New List(Of String)
        For Each Row As System.Windows.Forms.DataGridViewRow In Grid.Rows
            ' A row with a blank condition is dropped together with its description and style.
            If Row.IsNewRow OrElse Trim(Row.Cells(0).Value & "") = "" Then Continue For
            ' Tabs inside a value become spaces, so the value cannot split into extra fields when
            ' the text is read back.
            Parts.Add(Replace(Trim(Row.Cells(0).Value & ""), vbTab, " "))
            Parts.Add(Replace(Row.Cells(1).Value & "", vbTab, " "))
            Parts.Add(Replace(Row.Cells(2).Value & "", vbTab, " "))
        Next
        DynamicStyleExpress = Join(Parts.ToArray(), vbTab)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
