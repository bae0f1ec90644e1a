''' <summary>
''' A combo box of the items of one basic data class: TableName names the class's table, and the
''' list holds its items that are not disabled and meet FixedAttachFilter and TempAttachFilter,
''' in the order of OrderByFields (by code when empty). With ManageEnable, F2 opens the class's
''' selection window, where items can also be added or edited; the item picked there becomes the
''' value.
''' </summary>
Public Class BasicDataComboBox
    Inherits Easy.Win.Input.EasyComboBox

    Private m_TableName As String
    Private m_FixedAttachFilter As String
    Private m_TempAttachFilter As String
    Private m_OrderByFields As String
    Private m_ManageEnable As Boolean = True

    Public Sub New()
        MyBase.New()
        AddHandler Me.TextBox.KeyDown, AddressOf TextBox_KeyDown
    End Sub

    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
            BuildSourceString()
        End Set
    End Property

    Public Property FixedAttachFilter() As String
        Get
            Return m_FixedAttachFilter
        End Get
        Set(ByVal Value As String)
            m_FixedAttachFilter = Value
            BuildSourceString()
        End Set
    End Property

    Public Property TempAttachFilter() As String
        Get
            Return m_TempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_TempAttachFilter = Value
            BuildSourceString()
        End Set
    End Property

    Public Property OrderByFields() As String
        Get
            Return m_OrderByFields
        End Get
        Set(ByVal Value As String)
            m_OrderByFields = Value
            BuildSourceString()
        End Set
    End Property

    Public Property ManageEnable() As Boolean
        Get
            Return m_ManageEnable
        End Get
        Set(ByVal Value As Boolean)
            m_ManageEnable = Value
        End Set
    End Property

    ''' <summary>
    ''' The list's query and connection follow the table and the filters.
    ''' </summary>
    Private Sub BuildSourceString()
        If DesignMode OrElse Trim(m_TableName & "") = "" Then Exit Sub
        Me.Connection = If(CnnAccount, CnnMain)
        Me.SourceString = "Select * from " & m_TableName & " Where FDisabled=0" _
            & IIf(Trim(m_FixedAttachFilter & "") <> "", " And (" & m_FixedAttachFilter & ")", "") _
            & IIf(Trim(m_TempAttachFilter & "") <> "", " And (" & m_TempAttachFilter & ")", "") _
            & " Order by " & IIf(Trim(m_OrderByFields & "") = "", "FCode", m_OrderByFields)
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.F2 OrElse Not m_ManageEnable OrElse Me.ReadOnly OrElse Trim(m_TableName & "") = "" Then Exit Sub
        e.Handled = True
        Dim Base As New EasyBase
        Dim dt As DataTable = Base.BaseSelect(m_TableName, m_FixedAttachFilter & "", m_TempAttachFilter & "", False, "", True)
        ' Items may have been added or changed in the window, so the list is read again.
        Me.ReloadDropList()
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Me.Value = dt.Rows(0)(IIf(Me.ValueField & "" = "", "FID", Me.ValueField))
        End If
    End Sub
End Class
