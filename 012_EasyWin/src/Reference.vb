' Declares XML-serializable parameter classes and enums under one XML namespace, plus result
' wrappers and handler delegates for asynchronous operations that finish with an
' AsyncCompletedEventArgs. SqlParameter inherits DbParameter, which inherits the
' MarshalByRefObject class declared here rather than System.MarshalByRefObject. The XmlInclude
' attributes on the two bases let the XmlSerializer write and read a SqlParameter wherever a base
' type is declared. Each CompletedEventArgs class keeps the results array handed to its Friend
' constructor. When Result is read, it first rethrows any recorded error or cancellation and then
' converts element 0 to that class's fixed type under VB conversion rules.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SqlParameter)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DbParameter))>  _
Public MustInherit Class MarshalByRefObject
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SqlParameter))>  _
Public MustInherit Class DbParameter
    Inherits MarshalByRefObject
    
    ''' <summary>
    ''' The unqualified DbType resolves to the enum declared in this file, not System.Data.DbType,
    ''' because types of the containing namespace win over imported ones; left uninitialised it is
    ''' 0, the first member AnsiString.
    ''' </summary>
    Private dbTypeField As DbType
    
    ''' <summary>
    ''' Initialised to Input to agree with the DefaultValue attribute on Direction: the
    ''' XmlSerializer leaves out a value equal to the default, so a reader that never sees the
    ''' element must already hold Input, or a round trip would change the direction.
    ''' </summary>
    Private directionField As ParameterDirection = ParameterDirection.Input
    
    ''' <summary>
    ''' No DefaultValue attribute, so this flag is written on every serialization, False included.
    ''' </summary>
    Private isNullableField As Boolean
    
    ''' <summary>
    ''' Starts as an empty string to match the DefaultValue("") attribute; an empty name is left out
    ''' of the XML and comes back as "" on reading.
    ''' </summary>
    Private parameterNameField As String = ""
    
    ''' <summary>
    ''' Defaults to 0 and, lacking a DefaultValue attribute, is always written; no sign or range
    ''' check is applied.
    ''' </summary>
    Private sizeField As Integer
    
    ''' <summary>
    ''' Same pairing as the parameter name: the initializer and the attribute must stay equal for
    ''' round trips to hold.
    ''' </summary>
    Private sourceColumnField As String = ""
    
    ''' <summary>
    ''' False here matches DefaultValue(false), so only True appears in serialized output.
    ''' </summary>
    Private sourceColumnNullMappingField As Boolean = false
    
    ''' <summary>
    ''' Matches the DefaultValue attribute; Original is declared first in the local DataRowVersion,
    ''' so without this initializer the field would be 0, meaning Original rather than Current.
    ''' </summary>
    Private sourceVersionField As DataRowVersion = DataRowVersion.Current
    
    ''' <summary>
    ''' Typed as Object, so the XmlSerializer records the runtime type of whatever is stored; a
    ''' value of a type it cannot map makes serialization throw instead of being dropped.
    ''' </summary>
    Private valueField As Object
    
    '''<remarks/>
    Public Property DbType() As DbType
        Get
            Return Me.dbTypeField
        End Get
        Set
            ' Stores any number cast to DbType without checking; the XmlSerializer refuses to
            ' write a value that is not a declared member, e.g. CType(99, DbType), so such a value
            ' only surfaces as an error when the object is serialized.
            Me.dbTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute(ParameterDirection.Input)>  _
    Public Property Direction() As ParameterDirection
        Get
            Return Me.directionField
        End Get
        Set
            ' Any value other than Input makes the element appear in serialized output.
            Me.directionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property IsNullable() As Boolean
        Get
            ' Plain storage; nothing here ties this flag to whether Value holds Nothing.
            Return Me.isNullableField
        End Get
        Set
            Me.isNullableField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property ParameterName() As String
        Get
            Return Me.parameterNameField
        End Get
        Set
            ' Nothing is stored as given; the empty-string start value holds only until a caller
            ' assigns.
            Me.parameterNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Size() As Integer
        Get
            Return Me.sizeField
        End Get
        Set
            ' Stored verbatim; negative numbers are accepted at this level.
            Me.sizeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property SourceColumn() As String
        Get
            Return Me.sourceColumnField
        End Get
        Set
            Me.sourceColumnField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute(false)>  _
    Public Property SourceColumnNullMapping() As Boolean
        Get
            Return Me.sourceColumnNullMappingField
        End Get
        Set
            Me.sourceColumnNullMappingField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute(DataRowVersion.Current)>  _
    Public Property SourceVersion() As DataRowVersion
        Get
            Return Me.sourceVersionField
        End Get
        Set
            ' Assigning any value but Current makes the element appear in the XML.
            Me.sourceVersionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Value() As Object
        Get
            Return Me.valueField
        End Get
        Set
            ' Only the reference is stored, so a mutable object changed after assignment is
            ' serialized in its changed state.
            Me.valueField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Class SqlParameter
    Inherits DbParameter
    
    ''' <summary>
    ''' Left at 0, which matches no named SqlCompareOptions member because None is 1 here; flags
    ''' combine with Or, e.g. IgnoreCase Or IgnoreWidth = 2 + 16 = 18.
    ''' </summary>
    Private compareInfoField As SqlCompareOptions
    
    ''' <summary>
    ''' The three XML schema collection strings start as Nothing and carry no DefaultValue
    ''' attribute.
    ''' </summary>
    Private xmlSchemaCollectionDatabaseField As String
    
    Private xmlSchemaCollectionOwningSchemaField As String
    
    Private xmlSchemaCollectionNameField As String
    
    ''' <summary>
    ''' Defaults to 0; the value is not checked against any list of locales.
    ''' </summary>
    Private localeIdField As Integer
    
    ''' <summary>
    ''' Precision and Scale start at 0 to match their DefaultValue(GetType(Byte), "0") attributes,
    ''' so a 0 is omitted from the XML and restored by this initializer on reading.
    ''' </summary>
    Private precisionField As Byte = 0
    
    ''' <summary>
    ''' Same default pairing as precision; the Byte type limits both to 0 through 255.
    ''' </summary>
    Private scaleField As Byte = 0
    
    ''' <summary>
    ''' Defaults to 0, the first SqlDbType member BigInt, and is held apart from the inherited
    ''' DbType field; nothing here keeps the two in step.
    ''' </summary>
    Private sqlDbTypeField As SqlDbType
    
    ''' <summary>
    ''' Kept separate from the inherited Value field; setting one leaves the other unchanged.
    ''' </summary>
    Private sqlValueField As Object
    
    ''' <summary>
    ''' The UDT and table type name strings both start as Nothing.
    ''' </summary>
    Private udtTypeNameField As String
    
    Private typeNameField As String
    
    ''' <summary>
    ''' Defaults to 0 and, like Size, is not range-checked.
    ''' </summary>
    Private offsetField As Integer
    
    '''<remarks/>
    Public Property CompareInfo() As SqlCompareOptions
        Get
            Return Me.compareInfoField
        End Get
        Set
            ' Any integer is accepted; because SqlCompareOptions carries the Flags attribute, the
            ' serializer writes a combined value as a list of member names.
            Me.compareInfoField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property XmlSchemaCollectionDatabase() As String
        Get
            Return Me.xmlSchemaCollectionDatabaseField
        End Get
        Set
            Me.xmlSchemaCollectionDatabaseField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property XmlSchemaCollectionOwningSchema() As String
        Get
            Return Me.xmlSchemaCollectionOwningSchemaField
        End Get
        Set
            Me.xmlSchemaCollectionOwningSchemaField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property XmlSchemaCollectionName() As String
        Get
            Return Me.xmlSchemaCollectionNameField
        End Get
        Set
            Me.xmlSchemaCollectionNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property LocaleId() As Integer
        Get
            Return Me.localeIdField
        End Get
        Set
            Me.localeIdField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute(GetType(Byte), "0")>  _
    Public Property Precision() As Byte
        Get
            Return Me.precisionField
        End Get
        Set
            Me.precisionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.ComponentModel.DefaultValueAttribute(GetType(Byte), "0")>  _
    Public Property Scale() As Byte
        Get
            Return Me.scaleField
        End Get
        Set
            Me.scaleField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SqlDbType() As SqlDbType
        Get
            Return Me.sqlDbTypeField
        End Get
        Set
            ' Changing SqlDbType does not alter DbType, Precision, Scale or Size.
            Me.sqlDbTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SqlValue() As Object
        Get
            Return Me.sqlValueField
        End Get
        Set
            ' Independent of Value: a caller that reads Value after setting only SqlValue sees the
            ' old content.
            Me.sqlValueField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property UdtTypeName() As String
        Get
            Return Me.udtTypeNameField
        End Get
        Set
            Me.udtTypeNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property TypeName() As String
        Get
            Return Me.typeNameField
        End Get
        Set
            Me.typeNameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Offset() As Integer
        Get
            Return Me.offsetField
        End Get
        Set
            Me.offsetField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class GetDataSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the array passed in by the completing call; only element 0 is ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so instances come only from code in the same assembly; error, cancellation and user
    ''' state go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and UserState.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Keeps the caller's array reference, so later writes to that array change what Result
        ' returns.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            ' Throws before any cast when the operation failed or was cancelled: a
            ' TargetInvocationException wrapping Error, or an InvalidOperationException when
            ' Cancelled is set.
            Me.RaiseExceptionIfNecessary
            ' A Nothing array gives NullReferenceException and an empty one
            ' IndexOutOfRangeException; an element that is not a DataSet makes CType throw
            ' InvalidCastException, while Nothing comes back as Nothing.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class GetSingleValueCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Object
        Get
            ' Read Error or Cancelled first to avoid the exception this call raises.
            Me.RaiseExceptionIfNecessary
            ' The cast to Object converts nothing, so the caller gets the element unchanged and
            ' must convert it itself; a boxed Integer 5 stays a boxed Integer.
            Return CType(Me.results(0),Object)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Same storage pattern as the DataSet wrapper; this one reports an Integer.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' VB conversion applies: Nothing becomes 0, a boxed Integer 3 stays 3, a String "42"
            ' is parsed to 42, and a non-numeric string such as "abc" throws InvalidCastException.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteWithParasCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same single-element results layout as the Execute wrapper.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Identical conversion to the Execute wrapper, so a missing (Nothing) result reads as
            ' 0 and cannot be told apart from a real 0 through Result alone.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteProcedureCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Error and cancellation are checked before the string conversion.
            Me.RaiseExceptionIfNecessary
            ' CType to String: Nothing stays Nothing, and a non-string element such as a boxed
            ' Integer 7 becomes "7" under VB rules rather than throwing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteProcedureWithResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            Me.RaiseExceptionIfNecessary
            ' Same DataSet cast rules as the GetDataSet wrapper.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class CopyDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing converts to False, a boxed numeric 0 to False and any other number to True;
            ' a String element is parsed, so "True" gives True and "yes" throws
            ' InvalidCastException.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ValiditySQLCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing passes through unchanged, so test for it before using string members.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class BeginTransCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Whatever text arrives in element 0 is passed through without interpretation.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class CommitTransCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading Result on a cancelled call throws InvalidOperationException, so check
            ' Cancelled first when cancellation is expected.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class RollbackTransCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing converts to Nothing here, so callers that compare the text must allow for a
            ' missing value.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteMethodCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Same String conversion as the ExecuteProcedure wrapper: a boxed number becomes its
            ' text, e.g. 12 becomes "12".
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Partial Public Class ExecuteMethodWithResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Data.DataSet
        Get
            Me.RaiseExceptionIfNecessary
            ' DataSet result: an element of any other type throws InvalidCastException here, after
            ' the error check has passed.
            Return CType(Me.results(0),System.Data.DataSet)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Enum DataRowVersion
    
    '''<remarks/>
    Original
    
    '''<remarks/>
    Current
    
    '''<remarks/>
    Proposed
    
    '''<remarks/>
    [Default]
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Enum DbType
    
    '''<remarks/>
    AnsiString
    
    '''<remarks/>
    Binary
    
    '''<remarks/>
    [Byte]
    
    '''<remarks/>
    [Boolean]
    
    '''<remarks/>
    Currency
    
    '''<remarks/>
    [Date]
    
    '''<remarks/>
    DateTime
    
    '''<remarks/>
    [Decimal]
    
    '''<remarks/>
    [Double]
    
    '''<remarks/>
    Guid
    
    '''<remarks/>
    Int16
    
    '''<remarks/>
    Int32
    
    '''<remarks/>
    Int64
    
    '''<remarks/>
    [Object]
    
    '''<remarks/>
    [SByte]
    
    '''<remarks/>
    [Single]
    
    '''<remarks/>
    [String]
    
    '''<remarks/>
    Time
    
    '''<remarks/>
    UInt16
    
    '''<remarks/>
    UInt32
    
    '''<remarks/>
    UInt64
    
    '''<remarks/>
    VarNumeric
    
    '''<remarks/>
    AnsiStringFixedLength
    
    '''<remarks/>
    StringFixedLength
    
    '''<remarks/>
    Xml
    
    '''<remarks/>
    DateTime2
    
    '''<remarks/>
    DateTimeOffset
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteMethodCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteMethodCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteMethodWithResultCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteMethodWithResultCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteProcedureCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteProcedureCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteProcedureWithResultCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteProcedureWithResultCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ExecuteWithParasCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteWithParasCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub GetDataSetCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataSetCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub GetSingleValueCompletedEventHandler(ByVal sender As Object, ByVal e As GetSingleValueCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Enum ParameterDirection
    
    '''<remarks/>
    Input
    
    '''<remarks/>
    Output
    
    '''<remarks/>
    InputOutput
    
    '''<remarks/>
    ReturnValue
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub RollbackTransCompletedEventHandler(ByVal sender As Object, ByVal e As RollbackTransCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub SetCommandTimeoutCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Flags(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Enum SqlCompareOptions
    
    '''<remarks/>
    None = 1
    
    '''<remarks/>
    IgnoreCase = 2
    
    '''<remarks/>
    IgnoreNonSpace = 4
    
    '''<remarks/>
    IgnoreKanaType = 8
    
    '''<remarks/>
    IgnoreWidth = 16
    
    '''<remarks/>
    BinarySort = 32
    
    '''<remarks/>
    BinarySort2 = 64
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5485"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.valdalor.cn")>  _
Public Enum SqlDbType
    
    '''<remarks/>
    BigInt
    
    '''<remarks/>
    Binary
    
    '''<remarks/>
    Bit
    
    '''<remarks/>
    [Char]
    
    '''<remarks/>
    DateTime
    
    '''<remarks/>
    [Decimal]
    
    '''<remarks/>
    Float
    
    '''<remarks/>
    Image
    
    '''<remarks/>
    Int
    
    '''<remarks/>
    Money
    
    '''<remarks/>
    NChar
    
    '''<remarks/>
    NText
    
    '''<remarks/>
    NVarChar
    
    '''<remarks/>
    Real
    
    '''<remarks/>
    UniqueIdentifier
    
    '''<remarks/>
    SmallDateTime
    
    '''<remarks/>
    SmallInt
    
    '''<remarks/>
    SmallMoney
    
    '''<remarks/>
    Text
    
    '''<remarks/>
    Timestamp
    
    '''<remarks/>
    TinyInt
    
    '''<remarks/>
    VarBinary
    
    '''<remarks/>
    VarChar
    
    '''<remarks/>
    [Variant]
    
    '''<remarks/>
    Xml
    
    '''<remarks/>
    Udt
    
    '''<remarks/>
    Structured
    
    '''<remarks/>
    [Date]
    
    '''<remarks/>
    Time
    
    '''<remarks/>
    DateTime2
    
    '''<remarks/>
    DateTimeOffset
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub ValiditySQLCompletedEventHandler(ByVal sender As Object, ByVal e As ValiditySQLCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub BeginTransCompletedEventHandler(ByVal sender As Object, ByVal e As BeginTransCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub CommitTransCompletedEventHandler(ByVal sender As Object, ByVal e As CommitTransCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483")>  _
Public Delegate Sub CopyDataCompletedEventHandler(ByVal sender As Object, ByVal e As CopyDataCompletedEventArgs)
