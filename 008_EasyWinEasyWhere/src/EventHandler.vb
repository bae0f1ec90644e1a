''' <summary>
''' Defines the events that forms and callers subscribe to for query filters, filter and parameter
''' value changes, variable lookups and parameter exclusion, and the Friend methods that raise them.
''' Each nested argument class has Friend fields that code in the same assembly fills before
''' raising; subscribers read them through read-only properties. A few properties have setters
''' (DynamicFixedFilter, DynamicTempFilter, VariableValue, Exclude), so a handler can write an
''' answer into the shared argument object for the raiser to read once RaiseEvent returns. Some
''' raisers take the form as sender; the others pass this EventHandler instance.
''' </summary>
Public Class EventHandler
    Public Class SetDynamicAttachFilterEventArgs
        ''' <summary>
        ''' Friend, so only code in this assembly fills the identifying values; handlers outside it
        ''' can only read them through the properties below.
        ''' </summary>
        Friend _QueryID As String
        Friend _QueryType As QueryTypeEnum
        Friend _SrcTable As String
        Friend _FieldName As String
        ''' <summary>
        ''' Private with a public setter: the handler writes the filter and the raiser reads it back
        ''' from the same object after the event returns.
        ''' </summary>
        Private _DynamicFixedFilter As String
        Private _DynamicTempFilter As String
        ''' <summary>
        ''' The property below has no setter, so only assembly code can assign which collection the
        ''' handler sees.
        ''' </summary>
        Friend m_Parameters As ParameterCollection

        '<C1FlexGrid>的查询编号
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
            End Get
        End Property
        '<C1FlexGrid>的查询类型
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return _QueryType
            End Get
        End Property
        '<TextBox>对应的数据源表名
        Public ReadOnly Property SrcTable() As String
            Get
                Return _SrcTable
            End Get
        End Property
        '<TextBox>对应的字段名
        Public ReadOnly Property FieldName() As String
            Get
                Return _FieldName
            End Get
        End Property
        '特殊过滤条件, 如: Life='1' AND Quit='0'
        Public Property DynamicFixedFilter() As String
            Get
                Return _DynamicFixedFilter
            End Get
            Set(ByVal Value As String)
                _DynamicFixedFilter = Value
            End Set
        End Property
        '<以下暂不使用>根据<TextBox>当前输入值设置的临时过滤条件, 如: Name LIKE '%ABC%' OR Code LIKE '%ABC'
        Public Property DynamicTempFilter() As String
            Get
                Return _DynamicTempFilter
            End Get
            Set(ByVal Value As String)
                _DynamicTempFilter = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the collection object itself, so a handler reads the same ParameterCollection
        ''' that the raising code assigned.
        ''' </summary>
        Public ReadOnly Property Parameters() As ParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

    End Class
#Region " 各种事件 "
    '设置动态加入的过滤条件
    Public Event SetDynamicAttachFilter(ByVal sender As Object, ByVal e As EventHandler.SetDynamicAttachFilterEventArgs)
    ''' <summary>
    ''' The caller passes the form as sender, not Me. If no handler is attached, RaiseEvent does
    ''' nothing and DynamicFixedFilter keeps any value set before the call, which is Nothing if none
    ''' was set.
    ''' </summary>
    Friend Sub _SetDynamicAttachFilter(ByVal Form As Object, ByVal e As EventHandler.SetDynamicAttachFilterEventArgs)
        RaiseEvent SetDynamicAttachFilter(Form, e)
    End Sub

    '过滤值发生变化
    Public Class FilterValueChangedEventArgs
        Friend _QueryID As String
        Friend _QueryType As QueryTypeEnum
        Friend _FieldName As String
        ''' <summary>
        ''' Typed as Object because the changed value comes from whichever control raised it;
        ''' handlers must check or convert its type themselves.
        ''' </summary>
        Friend _Value As Object
        '<C1FlexGrid> 的查询编号
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
            End Get
        End Property
        '<C1FlexGrid>的查询类型
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return _QueryType
            End Get
        End Property
        '<TextBox>对应的字段名
        Public ReadOnly Property FieldName() As String
            Get
                Return _FieldName
            End Get
        End Property
        '<Control> 变化后的数值
        Public ReadOnly Property Value() As Object
            Get
                Return _Value
            End Get
        End Property
    End Class
    Public Event FilterValueChanged(ByVal sender As Object, ByVal e As EventHandler.FilterValueChangedEventArgs)
    ''' <summary>
    ''' Like _SetDynamicAttachFilter, this forwards the caller's form as sender so handlers can tell
    ''' which form the change came from.
    ''' </summary>
    Friend Sub _FilterValueChanged(ByVal Form As Object, ByVal e As EventHandler.FilterValueChangedEventArgs)
        RaiseEvent FilterValueChanged(Form, e)
    End Sub

    '读取变量的数值
    Public Class GetVariableValueEventArgs
        Friend _VariableName As String
        ''' <summary>
        ''' This is the handler's answer slot. It stays Nothing unless a subscriber assigns it, so
        ''' the raiser must allow for an unanswered lookup.
        ''' </summary>
        Private _VariableValue As Object
        Public ReadOnly Property VariableName() As String
            Get
                Return _VariableName
            End Get
        End Property
        Public Property VariableValue() As Object
            Get
                Return _VariableValue
            End Get
            Set(ByVal value As Object)
                _VariableValue = value
            End Set
        End Property
    End Class
    Public Event GetVariableValue(ByVal sender As Object, ByVal e As EventHandler.GetVariableValueEventArgs)
    ''' <summary>
    ''' The sender is Me, the EventHandler instance, so a subscriber cannot get the form from sender
    ''' here.
    ''' </summary>
    Friend Sub _GetVariableValue(ByVal e As EventHandler.GetVariableValueEventArgs)
        RaiseEvent GetVariableValue(Me, e)
    End Sub

    '参数数值发生变化
    Public Class ParameterValueChangedEventArgs
        Friend _QueryID As String
        Friend _QueryType As QueryTypeEnum
        ''' <summary>
        ''' The whole parameter set travels with the single changed name and value, so a handler can
        ''' look at the other parameters while reacting to one.
        ''' </summary>
        Friend _Parameters As ParameterCollection
        Friend _ParameterName As String
        Friend _ParameterValue As Object
        '<C1FlexGrid> 的查询编号
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
            End Get
        End Property
        '<C1FlexGrid>的查询类型
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return _QueryType
            End Get
        End Property
        '参数集
        Public ReadOnly Property Parameters() As ParameterCollection
            Get
                Return _Parameters
            End Get
        End Property
        '参数名
        Public ReadOnly Property ParameterName() As String
            Get
                Return _ParameterName
            End Get
        End Property
        '参数值
        Public ReadOnly Property ParameterValue() As Object
            Get
                Return _ParameterValue
            End Get
        End Property
    End Class
    Public Event ParameterValueChanged(ByVal sender As Object, ByVal e As EventHandler.ParameterValueChangedEventArgs)
    ''' <summary>
    ''' Takes the form as sender, like the other form-based raisers.
    ''' </summary>
    Friend Sub _ParameterValueChanged(ByVal Form As Object, ByVal e As EventHandler.ParameterValueChangedEventArgs)
        RaiseEvent ParameterValueChanged(Form, e)
    End Sub

    '设置参数值是否排除
    Public Class SetParameterExcludeEventArgs
        Friend _QueryID As String
        Friend _QueryType As QueryTypeEnum
        Friend _Parameters As ParameterCollection
        Friend _ParameterName As String
        Friend _ParameterValue As Object
        ''' <summary>
        ''' Defaults to False, so the parameter is kept unless a handler sets True. When several
        ''' handlers are attached they share this one object in turn, so the last one to assign
        ''' Exclude decides the result.
        ''' </summary>
        Private _Exclude As Boolean
        '<C1FlexGrid> 的查询编号
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
            End Get
        End Property
        '<C1FlexGrid>的查询类型
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return _QueryType
            End Get
        End Property
        '参数集
        Public ReadOnly Property Parameters() As ParameterCollection
            Get
                Return _Parameters
            End Get
        End Property
        '参数名
        Public ReadOnly Property ParameterName() As String
            Get
                Return _ParameterName
            End Get
        End Property
        '参数值
        Public ReadOnly Property ParameterValue() As Object
            Get
                Return _ParameterValue
            End Get
        End Property
        '是否排除
        Public Property Exclude() As Boolean
            Get
                Return _Exclude
            End Get
            Set(ByVal Value As Boolean)
                _Exclude = Value
            End Set
        End Property
    End Class
    Public Event SetParameterExclude(ByVal sender As Object, ByVal e As EventHandler.SetParameterExcludeEventArgs)
    ''' <summary>
    ''' The sender is Me; after RaiseEvent returns, the caller reads e.Exclude to learn the
    ''' handlers' decision.
    ''' </summary>
    Friend Sub _SetParameterExclude(ByVal e As EventHandler.SetParameterExcludeEventArgs)
        RaiseEvent SetParameterExclude(Me, e)
    End Sub

    '过滤表达式发生改变
    Public Class FilterExpandSetChangedEventArgs
        ''' <summary>
        ''' Uses the m_ prefix instead of the underscore, but like the other Friend fields it is set
        ''' only from within this assembly.
        ''' </summary>
        Friend m_QueryType As QueryTypeEnum
        Friend m_QueryID As String
        '查询类型
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return m_QueryType
            End Get
        End Property
        '查询ID
        Public ReadOnly Property QueryID() As String
            Get
                Return m_QueryID
            End Get
        End Property
    End Class
    Public Event FilterExpandSetChanged(ByVal sender As Object, ByVal e As EventHandler.FilterExpandSetChangedEventArgs)
    ''' <summary>
    ''' Only the query type and ID are passed, so handlers must reload any filter details they need
    ''' from their own state.
    ''' </summary>
    Friend Sub _FilterExpandSetChanged(ByVal e As EventHandler.FilterExpandSetChangedEventArgs)
        RaiseEvent FilterExpandSetChanged(Me, e)
    End Sub
#End Region
End Class
