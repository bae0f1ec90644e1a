''' <summary>
''' The basic data tree of the reports' filter panel: the groups of BasicNodeTreeView, and under
''' each group (and under a class node) the items themselves, named "class|I|FID" and shown by
''' the fields of TextField. Picking a class, a group or an item filters the report.
''' </summary>
Public Class BasicTreeView
    Inherits BasicNodeTreeView

    Private m_TextField As String = "FCode,FName"
    Private m_OrderByFields As String
    Private m_AutoSetChecked As Boolean

    Public Sub New()
        MyBase.New()
        ShowItems = True
    End Sub

    ''' <summary>
    ''' The fields, separated by commas, whose values make the text of an item node.
    ''' </summary>
    Public Property TextField() As String
        Get
            Return m_TextField
        End Get
        Set(ByVal Value As String)
            m_TextField = Value
        End Set
    End Property

    ''' <summary>
    ''' The order of the items under a group (an Order by list); by code when empty.
    ''' </summary>
    Public Property OrderByFields() As String
        Get
            Return m_OrderByFields
        End Get
        Set(ByVal Value As String)
            m_OrderByFields = Value
        End Set
    End Property

    ''' <summary>
    ''' With check boxes shown, checking a node checks (or unchecks) the nodes under it too.
    ''' </summary>
    Public Property AutoSetChecked() As Boolean
        Get
            Return m_AutoSetChecked
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSetChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' The name of the class of the selected node.
    ''' </summary>
    Public ReadOnly Property SelectedItemClassName() As String
        Get
            If SelectedItemClassID <> "" AndAlso Classes.ContainsKey(SelectedItemClassID) Then Return CStr(Classes(SelectedItemClassID)("FName"))
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The ID of the selected item or group record; setting it selects that item's node.
    ''' </summary>
    Public Shadows Property SelectedItemID() As Integer
        Get
            Return MyBase.SelectedItemID
        End Get
        Set(ByVal Value As Integer)
            If Value <> 0 AndAlso Me.Nodes.Count > 0 Then SelectNode(Value)
        End Set
    End Property

    Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterCheck(e)
        If m_AutoSetChecked AndAlso e.Action <> TreeViewAction.Unknown Then SetChecked(e.Node.Nodes, e.Node.Checked)
    End Sub

    Private Sub SetChecked(ByVal Nodes As TreeNodeCollection, ByVal Checked As Boolean)
        For Each Node As TreeNode In Nodes
            Node.Checked = Checked
            SetChecked(Node.Nodes, Checked)
        Next
    End Sub

    Protected Overrides Sub AddItemNodes(ByVal Node As TreeNode, ByVal ItemClassID As String, ByVal Style As String, ByVal ParentID As Integer)
        Dim SQL As String, Table As String, dt As DataTable
        If ItemClassID = "" OrElse Not Classes.ContainsKey(ItemClassID) Then Exit Sub
        ' The records of a tree-style class are its groups already, and the items of a class
        ' grouped by a flat table sit under that table's records.
        If Style = "1" OrElse Style = "2" Then Exit Sub
        Dim Fields As String = Replace(Trim(m_TextField & ""), " ", "")
        If Fields = "" Then Fields = "FCode,FName"
        If LCase(BasicTableName) = "t_item" Then
            Table = "t_Item"
            SQL = "Select t_Item.FID," & Replace("t_Item." & Fields, ",", ",t_Item.") & " from t_Item Where t_Item.FDetail=1 And t_Item.FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'"
        Else
            Table = CStr(Classes(ItemClassID)("FSQLTableName"))
            SQL = "Select " & Table & ".FID," & Replace(Table & "." & Fields, ",", "," & Table & ".") & " from " & Table & " Where 1=1"
        End If
        ' Under a class node the items outside every group; under a group its own items.
        SQL = SQL & " And " & Table & ".FParentID=" & ParentID
        If Trim(AttachFilter & "") <> "" Then SQL = SQL & " And (" & AttachFilter & ")"
        SQL = SQL & " Order by " & IIf(Trim(m_OrderByFields & "") = "", Table & ".FCode", m_OrderByFields)
        dt = Cnn.GetDataTable(SQL)
        If dt Is Nothing Then Exit Sub
        For Each dr As DataRow In dt.Rows
            Dim Text As String = ""
            For i As Integer = 1 To dt.Columns.Count - 1
                Text = Text & IIf(Text = "", "", " ") & Trim(dr(i) & "")
            Next
            Node.Nodes.Add(ItemClassID & "|I|" & dr("FID"), Text)
        Next
        dt.Dispose()
    End Sub
End Class
