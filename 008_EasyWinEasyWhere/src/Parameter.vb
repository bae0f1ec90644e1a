''' <summary>
''' Describes query parameters and the initial field values that go with them, and the collections
''' that hold each kind. Parameter carries a name, field type, operator, the stored and entered
''' values, a caption, a description, and visibility and must-input flags. ParameterCollection keeps
''' them in insertion order and finds them by name without regard to case. InitPara pairs a field
''' name with a value and a kind, and InitParas holds a list of them.
''' </summary>
Public Class Parameter
    Public Name As String
    Public DataType As EasyFC.FieldType
    Public [Operator] As String
    Public Value As Object
    Public InputValue As Object
    Public Descript As String
    Public Caption As String
    Public Visible As Boolean
    Public MustInput As Boolean
End Class

Public Class ParameterCollection
    Inherits CollectionBase

    Sub Add(ByVal Parameter As Parameter)
        List.Add(Parameter)
    End Sub

    Sub Insert(ByVal index As Integer, ByVal Parameter As Parameter)
        List.Insert(index, Parameter)
    End Sub

    Sub Remove(ByVal index As Integer)
        ' An out-of-range index only shows a message box and removes nothing, so callers get no
        ' exception. For example, index 3 with Count 3 fails the check.
        If (index > Count - 1 Or index < 0) Then
            MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Parameter
        Get
            Return CType(List.Item(index), Parameter)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the index overload, an unknown name returns Nothing instead of throwing, so callers
    ''' must test the result.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Parameter
        Get
            Dim i As Integer = Me.IndexOf(name)
            If i >= 0 Then
                Return CType(List.Item(i), Parameter)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function IndexOf(ByVal name As String) As Integer
        Dim i As Integer
        For i = 0 To List.Count - 1
            ' Both sides are lowercased, so "Amount" matches "amount". With duplicate names, the
            ' first match wins.
            If LCase(name) = Lcase(List.Item(i).name) Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class

Public Class InitPara
    Private m_FieldName As String
    Private m_Value As Object
    ''' <summary>
    ''' The parameterless and two-argument constructors leave this as BaseField.
    ''' </summary>
    Private m_ParaType As InitParaType = InitParaType.BaseField

    Public Sub New()
    End Sub

    Public Sub New(ByVal FieldName As String, ByVal Value As Object)
        m_FieldName = FieldName
        m_Value = Value
    End Sub

    Public Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal ParaType As InitParaType)
        m_FieldName = FieldName
        m_Value = Value
        m_ParaType = ParaType
    End Sub

    Public Property FieldName() As String
        Get
            Return m_FieldName
        End Get
        Set(ByVal Value As String)
            m_FieldName = Value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Object)
            m_Value = Value
        End Set
    End Property

    Public Property ParaType() As InitParaType
        Get
            Return m_ParaType
        End Get
        Set(ByVal Value As InitParaType)
            m_ParaType = Value
        End Set
    End Property
End Class

Public Class InitParas
    Inherits CollectionBase

    Default Public ReadOnly Property item(ByVal index As Integer) As InitPara
        Get
            Return CType(List.Item(index), InitPara)
        End Get
    End Property

    ''' <summary>
    ''' Appends an empty InitPara and returns it so the caller can set its properties in place.
    ''' </summary>
    Function Add() As InitPara
        Dim InitPara As New InitPara
        List.Add(InitPara)
        Return InitPara
    End Function

    Function Add(ByVal InitPara As InitPara)
        List.Add(InitPara)
    End Function

    Sub Remove(ByVal index As Integer)
        ' There is no range check here, unlike ParameterCollection.Remove, so a bad index raises
        ' ArgumentOutOfRangeException.
        List.RemoveAt(index)
    End Sub

End Class
