Imports Easy.Win

''' <summary>
''' The object builder lists the fields of the template's update table (and, for a bill, its detail
''' tables) and places a ready-made input control or grid for the chosen ones on the designer's
''' active container. Fields and tables that already have an object are shown grey.
''' </summary>
Partial Public Class frmBillTemplateObjectBuilder
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        AddHandler btnBuildAllObj.Click, AddressOf btnBuildAllObj_Click
        AddHandler cmdBuilder.Click, AddressOf cmdBuilder_Click
        AddHandler cmdBuilderAll.Click, AddressOf cmdBuilderAll_Click
        AddHandler TreeView1.MouseUp, AddressOf TreeView1_MouseUp
        AddHandler btnHelp.Click, AddressOf btnHelp_Click
    End Sub

    Private Sub frmBillTemplateObjectBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillTree()
    End Sub

    ''' <summary>
    ''' Node tags: "F:" plus a field of the update table, "T:" plus a detail table.
    ''' </summary>
    Private Sub FillTree()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        Dim Table As String = DesignForm.UpdateTableName & ""
        Dim Root As TreeNode = TreeView1.Nodes.Add("表外项 " & Table)
        Dim SQL As String = ""
        Dim TableID As Integer
        Try
            Select Case GetTableNameType(Table)
                Case 1
                    SQL = "Select b.FSQLColumnName,b.FName from t_ItemClass a Inner Join t_ItemPropDesc b on a.FItemClassID=b.FItemClassID Where a.FSQLTableName='" & Replace(Table, "'", "''") & "' Order by b.FIndex"
                Case 2
                    TableID = Val(Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(Table, "'", "''") & "'") & "")
                    SQL = "Select FSQLColumnName,FName from t_m_DBField Where FTableID=" & TableID & " Order by FIndex"
                Case 3
                    ' A table registered as a custom table (Tools menu): its fields are t_CustomTableField.
                    TableID = Val(Cnn.GetSingleValue("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(Table, "'", "''") & "' And FSystemID=0") & "")
                    SQL = "Select FSQLColumnName,FName from t_CustomTableField Where FTableID=" & TableID & " Order by FIndex"
            End Select
            If SQL <> "" Then
                For Each dr As DataRow In Cnn.GetDataTable(SQL).Rows
                    Dim n As TreeNode = Root.Nodes.Add(dr("FName") & " [" & dr("FSQLColumnName") & "]")
                    n.Tag = "F:" & dr("FSQLColumnName")
                    If BaseExists(dr("FSQLColumnName") & "") Then n.ForeColor = Color.Gray
                Next
            End If
            If DesignForm.TemplateClass = 0 AndAlso TableID <> 0 Then
                Dim GroupID As Integer = Val(Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FTableID=" & TableID) & "")
                Dim Sub1 As TreeNode = TreeView1.Nodes.Add("明细表")
                ' Custom tables form no group: the other custom tables of the database may be the bill's lines.
                SQL = IIf(GetTableNameType(Table) = 3, "Select FSQLTableName,FComment as FName from t_CustomTable Where FSystemID=0 And FTableID<>" & TableID & " Order by FIndex", _
                          "Select FSQLTableName,FName from t_m_DBTable Where FGroupID=" & GroupID & " And FOrder>1 Order by FIndex")
                For Each dr As DataRow In Cnn.GetDataTable(SQL).Rows
                    Dim n As TreeNode = Sub1.Nodes.Add(dr("FName") & " [" & dr("FSQLTableName") & "]")
                    n.Tag = "T:" & dr("FSQLTableName")
                    If GridExists(dr("FSQLTableName") & "") Then n.ForeColor = Color.Gray
                Next
            End If
        Catch ex As Exception
            MsgBox("读取数据字典失败：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        TreeView1.ExpandAll()
        TreeView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' True when an object of the page (outside grids) is already bound to FieldName.
    ''' </summary>
    Public Function BaseExists(ByVal FieldName As String) As Boolean
        For Each ctr As Object In ModDesign.GetControls(Me.DesignForm.Page)
            If TypeOf ctr Is Easy.Win.EasyGrid OrElse Not TypeOf ctr Is System.Windows.Forms.Control Then Continue For
            Dim Found As Boolean
            Dim v As Object = ModDesign.GetPropertyValue(ctr, "DB_FieldName", Found)
            If Found AndAlso LCase(v & "") = LCase(FieldName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the object of the selected field, or the grid of the selected detail table, unless
    ''' one exists already; one undo step removes it again.
    ''' </summary>
    Private Sub btnBuildObject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuildObject.Click
        Dim n As TreeNode = TreeView1.SelectedNode
        If n Is Nothing OrElse n.Tag Is Nothing Then
            MsgBox("请选择一个字段或明细表。", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim Tag As String = n.Tag
        Dim Name As String = Mid(Tag, 3)
        Dim Obj As Object = Nothing
        If Strings.Left(Tag, 2) = "F:" Then
            If BaseExists(Name) Then
                MsgBox("[" & Name & "]的对象已存在！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Obj = BuildBaseOBj(Name)
        Else
            If GridExists(Name) Then
                MsgBox("[" & Name & "]的表格已存在！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Obj = BuildGrid(Name)
        End If
        If Obj Is Nothing Then Exit Sub
        Dim Objs() As Object = {Obj}
        ModDesign.AddUnDoProcess(DesignForm, "DeleteControl", ModDesign.GetProcessObjInfos(Objs))
        DesignForm.Edited = True
        n.ForeColor = Color.Gray
    End Sub

End Class
