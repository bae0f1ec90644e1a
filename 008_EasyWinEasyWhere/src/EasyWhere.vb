''' <summary>
''' Defines the records and typed collections that carry filter parameters, plus EasyWhere, a facade
''' whose members pass calls and settings on to ModMain, to CnnMain and CnnAccount, or to an open
''' form. Parameter is a plain set of public fields for one parameter. ParameterCollection stores
''' these and looks them up by position or by case-insensitive name. InitPara and InitParas hold
''' field-name and value pairs whose kind starts as BaseField. EasyWhere's Get... and
''' SetInitParameter methods return only a flag or a string. Clause text is read afterwards from
''' read-only properties that report whatever ModMain holds when they are read.
''' </summary>
Public Class Parameter
    Public Name As String
    Public DataType As EasyFC.FieldType
    ''' <summary>
    ''' The name is bracketed because Operator is a reserved word in Visual Basic.
    ''' </summary>
    Public [Operator] As String
    Public Value As Object
    Public InputValue As Object
    Public Descript As String
    Public Caption As String
    Public Visible As Boolean
    Public MustInput As Boolean
End Class

''' <summary>
''' Typed wrapper over CollectionBase's inner List. Names are not checked for uniqueness, so when
''' two entries share a name, lookups by name only ever reach the first.
''' </summary>
Public Class ParameterCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Appends at the end, with no duplicate-name check.
    ''' </summary>
    Public Sub Add(ByVal Parameter As Parameter)
        List.Add(Parameter)
    End Sub

    ''' <summary>
    ''' An index equal to Count appends. Other out-of-range values go straight to List.Insert, which
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal Parameter As Parameter)
        List.Insert(index, Parameter)
    End Sub

    ''' <summary>
    ''' An out-of-range index shows a message box and leaves the list unchanged instead of throwing.
    ''' For example, with Count 3, index 3 fails because 3 &gt; 2, and index -1 fails because -1
    ''' &lt; 0; only 0 to 2 are removed.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        If index > Me.Count - 1 Or index < 0 Then
            MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Parameter
        Get
            Return CType(List(index), Parameter)
        End Get
    End Property

    ''' <summary>
    ''' When IndexOf gives -1, the getter ends without a Return and yields Nothing, so callers must
    ''' check the result before using it.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Parameter
        Get
            Dim I As Integer
            I = IndexOf(name)
            If I >= 0 Then
                Return CType(List(I), Parameter)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that lowercases both sides and returns the first matching position, or -1. For
    ''' example, "year" finds an entry named "YEAR". List.Item(I).name is resolved late-bound at run
    ''' time, so every stored item must expose a name member.
    ''' </summary>
    Public Function IndexOf(ByVal name As String) As Integer
        Dim I As Integer
        For I = 0 To List.Count - 1
            If LCase(name) = LCase(List.Item(I).name) Then
                Return (I)
            End If
        Next
        Return -1
    End Function
End Class

'初始化参数定义
Public Class InitPara
    ''' <summary>
    ''' Leaves FieldName and Value as Nothing and ParaType at BaseField. InitParas.Add() uses this
    ''' constructor and hands the blank instance back for filling.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Sets no ParaType, so the BaseField default from the field initializer stays.
    ''' </summary>
    Sub New(ByVal FieldName As String, ByVal Value As Object)
        m_FieldName = FieldName
        m_Value = Value
    End Sub

    Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal ParaType As InitParaType)
        m_FieldName = FieldName
        m_Value = Value
        m_ParaType = ParaType
    End Sub

    Private m_FieldName As String
    Property FieldName() As String
        Set(ByVal Value As String)
            m_FieldName = Value
        End Set
        Get
            Return m_FieldName
        End Get
    End Property

    Private m_Value As Object
    Property Value() As Object
        Set(ByVal Value As Object)
            m_Value = Value
        End Set
        Get
            Return m_Value
        End Get
    End Property

    ''' <summary>
    ''' The initializer runs before any constructor body, so every InitPara starts as BaseField
    ''' unless the three-argument constructor or the setter changes it.
    ''' </summary>
    Private m_ParaType As InitParaType = InitParaType.BaseField
    Property ParaType() As InitParaType
        Set(ByVal Value As InitParaType)
            m_ParaType = Value
        End Set
        Get
            Return m_ParaType
        End Get
    End Property

End Class
Public Class InitParas
    Inherits CollectionBase
    ''' <summary>
    ''' Creates, appends and returns a blank InitPara, so properties the caller sets afterwards land
    ''' on the instance already in the list.
    ''' </summary>
    Public Function Add() As InitPara
        Dim TmpInitPara As New InitPara
        List.Add(TmpInitPara)
        Return TmpInitPara
    End Function

    ''' <summary>
    ''' Stores the caller's instance itself, since InitPara is a class, so later changes made
    ''' through the caller's reference show in the collection.
    ''' </summary>
    Public Function Add(ByVal InitPara As InitPara)
        List.Add(InitPara)
    End Function

    ''' <summary>
    ''' Unlike ParameterCollection.Remove, there is no bounds check here. An invalid index reaches
    ''' List.RemoveAt, which throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        List.RemoveAt(index)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As InitPara
        Get
            Return CType(List(index), InitPara)
        End Get
    End Property

End Class

''' <summary>
''' Each member only forwards to CnnMain, CnnAccount, IEventHandler, ModMain or a form; nothing is
''' computed in this class itself.
''' </summary>
Public Class EasyWhere

    ''' <summary>
    ''' The setter stores the same connection in both CnnMain and CnnAccount, but the getter returns
    ''' only CnnMain. Set this before ConnectionAccount: setting it afterwards overwrites the
    ''' account connection as well.
    ''' </summary>
    Public Property Connection() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
            CnnAccount = Value
        End Set
    End Property

    Public Property ConnectionMain() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
        End Set
    End Property

    Public Property ConnectionAccount() As EasyDBConnection
        Get
            Return CnnAccount
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept in ModMain rather than on this object, as is UserID below.
    ''' </summary>
    Public Property AppPath() As String
        Get
            Return ModMain.AppPath
        End Get
        Set(ByVal Value As String)
            ModMain.AppPath = Value
        End Set
    End Property

    Public Property UserID() As Integer
        Get
            Return ModMain.UserID
        End Get
        Set(ByVal Value As Integer)
            ModMain.UserID = Value
        End Set
    End Property

    Public Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
        Set(ByVal Value As EventHandler)
            IEventHandler = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns only a Boolean. Any clause text has to be read from the ModMain-backed properties
    ''' further down.
    ''' </summary>
    Public Function GetWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByVal HideSortList As Boolean = False, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return ModMain.GetWhere(QueryID, QueryType, FilterParaDescFormat, HideSortList, AttachFilterID)
    End Function

    ''' <summary>
    ''' Same as the overload above, but hands a caller-built ParameterCollection to ModMain.
    ''' </summary>
    Public Function GetWhere(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByVal HideSortList As Boolean = False, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return ModMain.GetWhere(QueryID, QueryType, Parameters, FilterParaDescFormat, HideSortList, AttachFilterID)
    End Function

    Public Function GetDetailWhere(ByVal QueryID As String, ByVal GridID As Integer, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return ModMain.GetDetailWhere(QueryID, GridID, AttachFilterID)
    End Function

    Public Function GetCustomQueryWhere(ByVal QueryID As String, ByVal ParaQueryID As String, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return ModMain.GetCustomQueryWhere(QueryID, ParaQueryID, AttachFilterID)
    End Function

    Public Function GetCustomFilterWhere(ByVal QueryID As String, ByVal ParaQueryID As String, Optional ByVal AttachFilterID As String = Nothing) As Boolean
        Return ModMain.GetCustomFilterWhere(QueryID, ParaQueryID, AttachFilterID)
    End Function

    Public Function GetParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing) As Boolean
        Return ModMain.GetParameter(QueryID, QueryType, Parameters, FilterParaDescFormat)
    End Function

    ''' <summary>
    ''' Shortcut that passes Nothing for both the parameter collection and the description format.
    ''' </summary>
    Public Function GetParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum) As Boolean
        Return GetParameter(QueryID, QueryType, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' These read-only properties read ModMain each time they are called. Each one reflects
    ''' whatever the latest ModMain call left, not a value captured by this object.
    ''' </summary>
    Public ReadOnly Property WhereString() As String
        Get
            Return ModMain.WhereString
        End Get
    End Property

    Public ReadOnly Property HavingString() As String
        Get
            Return ModMain.HavingString
        End Get
    End Property

    Public ReadOnly Property WhereDepiction() As String
        Get
            Return ModMain.WhereDepiction
        End Get
    End Property

    Public ReadOnly Property WhereStringCustom() As String
        Get
            Return ModMain.WhereStringCustom
        End Get
    End Property

    Public ReadOnly Property WhereDepictionCustom() As String
        Get
            Return ModMain.WhereDepictionCustom
        End Get
    End Property

    Public ReadOnly Property WhereStringParameter() As String
        Get
            Return ModMain.WhereStringParameter
        End Get
    End Property

    Public ReadOnly Property WhereDepictionParameter() As String
        Get
            Return ModMain.WhereDepictionParameter
        End Get
    End Property

    Public ReadOnly Property HavingStringCustom() As String
        Get
            Return ModMain.HavingStringCustom
        End Get
    End Property

    Public ReadOnly Property HavingStringParameter() As String
        Get
            Return ModMain.HavingStringParameter
        End Get
    End Property

    ''' <summary>
    ''' Declared without an As clause, so it is typed Object rather than String, unlike
    ''' OrderByDepiction.
    ''' </summary>
    Public ReadOnly Property OrderByString()
        Get
            Return ModMain.OrderByString
        End Get
    End Property

    Public ReadOnly Property OrderByDepiction() As String
        Get
            Return ModMain.OrderByDepiction
        End Get
    End Property

    Public ReadOnly Property Parameters() As ParameterCollection
        Get
            Return ModMain.Parameters
        End Get
    End Property

    ''' <summary>
    ''' Form is untyped. A FrmGetWhere or a FrmGetParameter gives that form's own Parameters.
    ''' Anything else, including Nothing, fails both TypeOf tests, so the getter ends without a
    ''' Return and yields Nothing.
    ''' </summary>
    Public ReadOnly Property Parameters(ByVal Form) As ParameterCollection
        Get
            If TypeOf Form Is FrmGetWhere Then
                Return CType(Form, FrmGetWhere).Parameters
            ElseIf TypeOf Form Is FrmGetParameter Then
                Return CType(Form, FrmGetParameter).Parameters
            End If
        End Get
    End Property

    Public Property FilterProjName() As String
        Get
            Return ModMain.FilterProjName
        End Get
        Set(ByVal Value As String)
            ModMain.FilterProjName = Value
        End Set
    End Property

    Public Property FilterExpandSupport() As Boolean
        Get
            Return ModMain.FilterExpandSupport
        End Get
        Set(ByVal Value As Boolean)
            ModMain.FilterExpandSupport = Value
        End Set
    End Property

    Public Property FilterExpandToMyReportsAllow() As Boolean
        Get
            Return ModMain.FilterExpandToMyReportsAllow
        End Get
        Set(ByVal Value As Boolean)
            ModMain.FilterExpandToMyReportsAllow = Value
        End Set
    End Property

    ''' <summary>
    ''' Single-query form: supplies Nothing as the second query ID and ParameterTypeEnum.Report as
    ''' its type, which fills the two trailing ModMain arguments. The SQL outputs are ByRef here and
    ''' reach the caller only if ModMain's matching parameters are ByRef as well.
    ''' </summary>
    Public Function SetInitParameter(ByVal QueryID As String, ByVal QueryType As ParameterTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByRef ParaFilterSQLWhere As String = Nothing, Optional ByRef ParaFilterSQLHaving As String = Nothing) As String
        Return ModMain.SetInitParameter(QueryID, QueryType, Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving, Nothing, ParameterTypeEnum.Report)
    End Function

    ''' <summary>
    ''' Passes both query pairs; the second pair goes after the two SQL outputs, following ModMain's
    ''' argument order.
    ''' </summary>
    Public Function SetInitParameter(ByVal QueryID1 As String, ByVal QueryType1 As ParameterTypeEnum, ByVal QueryID2 As String, ByVal QueryType2 As ParameterTypeEnum, ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByRef ParaFilterSQLWhere As String = Nothing, Optional ByRef ParaFilterSQLHaving As String = Nothing) As String
        Return ModMain.SetInitParameter(QueryID1, QueryType1, Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving, QueryID2, QueryType2)
    End Function

    ''' <summary>
    ''' ParaFilterSQLWhere and ParaFilterSQLHaving are forwarded ByRef in the same way as in
    ''' SetInitParameter.
    ''' </summary>
    Public Function GetParametersFilter(ByVal Parameters As ParameterCollection, Optional ByVal FilterParaDescFormat As String = Nothing, Optional ByRef ParaFilterSQLWhere As String = Nothing, Optional ByRef ParaFilterSQLHaving As String = Nothing) As String
        Return ModMain.GetParametersFilter(Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving)
    End Function

    Public Function BuildInitFilter(ByVal Filter As String) As String
        Return ModMain.BuildInitFilter(Filter)
    End Function

    Public Function ExplainParameterInSQLString(ByVal SQL As String, ByVal Parameters As ParameterCollection) As String
        Return ModMain.ExplainParameterInSQLString(SQL, Parameters)
    End Function

    Public Function ExplainParameterInDescString(ByVal Text As String, ByVal Parameters As ParameterCollection, Optional ByVal DescOnly As Boolean = False) As String
        ' Fixes ModMain's three trailing arguments to Nothing, ParameterTypeEnum.Report and
        ' Nothing.
        Return ModMain.ExplainParameterInDescString(Text, Parameters, DescOnly, Nothing, ParameterTypeEnum.Report, Nothing)
    End Function

    ''' <summary>
    ''' Property keyed by form and parameter name. Only the setter forwards RaiseItemChanged; the
    ''' getter ignores it.
    ''' </summary>
    Public Property ParameterValue(ByVal Form As Object, ByVal ParameterName As String, Optional ByVal RaiseItemChanged As Boolean = False) As Object
        Get
            Return ModMain.GetParameterValue(Form, ParameterName)
        End Get
        Set(ByVal Value As Object)
            ModMain.SetParameterValue(Form, ParameterName, Value, RaiseItemChanged)
        End Set
    End Property

    Public Sub ReLoadFieldItem(ByVal Form)
        ModMain.ReLoadFieldItem(Form)
    End Sub

    ''' <summary>
    ''' PeriodDay defaults to -1 and is passed through unchanged, as in GetPeriodEndDate.
    ''' </summary>
    Public Function GetPeriodStartDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal PeriodDay As Integer = -1) As Date
        Return ModMain.GetPeriodStartDate(Year, Month, PeriodDay)
    End Function

    Public Function GetPeriodEndDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal PeriodDay As Integer = -1) As Date
        Return ModMain.GetPeriodEndDate(Year, Month, PeriodDay)
    End Function

    ''' <summary>
    ''' Overload without a connection: it uses CnnMain as it stands at call time. The defaults are
    ''' FindCustomParaName True and DataType EasyFC.FieldType.String.
    ''' </summary>
    Public Function GetSysVariableValue(ByVal VariableName As Object, Optional ByVal FindCustomParaName As Boolean = True, Optional ByVal DataType As EasyFC.FieldType = EasyFC.FieldType.String) As Object
        Return ModMain.GetSysVariableValue(CnnMain, VariableName, FindCustomParaName, DataType)
    End Function

    Public Function GetSysVariableValue(ByVal Cnn As EasyDBConnection, ByVal VariableName As Object, Optional ByVal FindCustomParaName As Boolean = True, Optional ByVal DataType As EasyFC.FieldType = EasyFC.FieldType.String) As Object
        Return ModMain.GetSysVariableValue(Cnn, VariableName, FindCustomParaName, DataType)
    End Function

    ''' <summary>
    ''' Runs against CnnMain, so it follows whatever Connection or ConnectionMain last set. The next
    ''' overload takes an explicit connection instead.
    ''' </summary>
    Public Function SetSysPara(ByVal strSQL As String) As String
        Return ModMain.SetSysPara(CnnMain, strSQL)
    End Function

    Public Function SetSysPara(ByVal Cnn As EasyDBConnection, ByVal strSQL As String) As String
        Return ModMain.SetSysPara(Cnn, strSQL)
    End Function

    Public Function FindSQLWhere(ByVal strSQL As String) As Integer
        Return ModMain.FindSQLWhere(strSQL)
    End Function

    Public Function FindSQLWord(ByVal strSQL As String, ByVal Word As String) As Integer
        Return ModMain.FindSQLWord(strSQL, Word)
    End Function

    Public Sub DeleteBillDetailFilterDefProj(ByVal TemplateID As String, Optional ByVal AttachFilterID As String = Nothing)
        ModMain.DeleteBillDetailFilterDefProj(TemplateID, AttachFilterID)
    End Sub

    ''' <summary>
    ''' Parameters is ByRef here, unlike in the other methods. A collection that ModMain assigns can
    ''' therefore replace the caller's reference, provided ModMain takes it ByRef too.
    ''' </summary>
    Public Function SetParametersForProj(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal AttachFilterID As String, ByVal ProjName As String, ByRef Parameters As ParameterCollection, ByVal FilterParaDescFormat As String, ByRef ParaFilterSQLWhere As String, ByRef ParaFilterSQLHaving As String) As String
        Return ModMain.SetParametersForProj(QueryType, QueryID, AttachFilterID, ProjName, Parameters, FilterParaDescFormat, ParaFilterSQLWhere, ParaFilterSQLHaving)
    End Function

    ''' <summary>
    ''' These project save and load calls pass every argument straight to ModMain. AttachFilterID
    ''' and ProjName default to Nothing where they are optional.
    ''' </summary>
    Public Sub SaveLocalProjToMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing)
        ModMain.SaveLocalProjToMainDefault(QueryID, QueryType, AttachFilterID)
    End Sub

    Public Sub LoadLocalProjFromMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing)
        ModMain.LoadLocalProjFromMainDefault(QueryID, QueryType, AttachFilterID)
    End Sub

    Public Sub SaveLocalProjToPublic(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing)
        ModMain.SaveLocalProjToPublic(QueryID, QueryType, AttachFilterID, ProjName)
    End Sub

    Public Sub LoadPublicProjToLocal(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing)
        ModMain.LoadPublicProjToLocal(QueryID, QueryType, AttachFilterID, ProjName)
    End Sub

    Public Sub LoadPublicProjToToMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing)
        ModMain.LoadPublicProjToToMainDefault(QueryID, QueryType, AttachFilterID, ProjName)
    End Sub

End Class
