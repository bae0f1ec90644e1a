Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Client proxy for a SOAP web service that runs database operations. It extends
''' SoapHttpClientProtocol, so each operation goes through Invoke or InvokeAsync with the operation
''' name and an object array. The array order must match the method's parameters because Invoke maps
''' values by position. The class also keeps a database name and password parsed from
''' ConnectionString, a local ConnectionState flag changed by Open and Close, and an encryption
''' helper that builds the credential argument.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5483"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="EasyWebServiceSoap", [Namespace]:="http://www.valdalor.cn"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(System.MarshalByRefObject))>  _
Friend Class EasyWebService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each OperationCompleted field holds the SendOrPostCallback given to InvokeAsync for one
    ''' operation. It stays Nothing until that operation's first Async call and is then reused for
    ''' later calls.
    ''' </summary>
    Private SetCommandTimeoutOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetDataSetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetSingleValueOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteWithParasOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteProcedureOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteProcedureWithResultOperationCompleted As System.Threading.SendOrPostCallback
    
    Private CopyDataOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ValiditySQLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BeginTransOperationCompleted As System.Threading.SendOrPostCallback
    
    Private CommitTransOperationCompleted As System.Threading.SendOrPostCallback
    
    Private RollbackTransOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteMethodOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExecuteMethodWithResultOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Tracks whether UseDefaultCredentials was chosen by a caller (True) or switched on
    ''' automatically for a local service (False). The ConnectionString setter switches default
    ''' credentials off again only while this is False.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' Filled from the ";database=" part of ConnectionString and appended again by its getter. Open
    ''' passes this field to the service, but the operation methods take their own DBName argument
    ''' and never read it.
    ''' </summary>
    Public DBName As String
    
    ''' <summary>
    ''' Plain-text password parsed from the ";pwd=" part of ConnectionString. getPassword puts it in
    ''' front of the text it encrypts, so it must be set before Open.
    ''' </summary>
    Public password As String
    
    ''' <summary>
    ''' Local flag only. Open sets it after a successful round trip and Close resets it. No
    ''' operation method checks it before contacting the service.
    ''' </summary>
    Private m_State As ConnectionState = ConnectionState.Closed
    
    ''' <summary>
    ''' Leaves the base Url and both parsed fields unset, so ConnectionString must be assigned
    ''' before Open or any operation call.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Within this constructor, the parameter named Url hides the inherited Url property, so the
    ''' argument goes through the ConnectionString setter. That setter strips any ";database=" and
    ''' ";pwd=" parts before the rest becomes the endpoint.
    ''' </summary>
    Public Sub New(ByVal Url As String)
        MyBase.New
        Me.ConnectionString = Url
        ' The getter appends the database and password suffixes again, but these follow the path,
        ' so the host and port that the Uri check reads are unchanged.
        If (Me.IsLocalFileSystemWebService(Me.ConnectionString) = true) Then
            ' Going through the shadowing property sets the explicit flag to True. The next line
            ' resets it to False, so that a later move to a remote URL can undo this automatic
            ' choice.
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' For a non-local URL the flag is marked explicit even though UseDefaultCredentials
            ' keeps its base value. The ConnectionString setter will then never touch the
            ' credentials.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' The getter rebuilds the full string: the base Url, then ";database=" and ";pwd=" parts only
    ''' for non-empty fields. Because VB treats Nothing = "" as True, unset fields are left out too.
    ''' Example: Url "U", DBName "D1", password "P1" gives "U;database=D1;pwd=P1", which the setter
    ''' parses back into the same three parts.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Url & IIf(DBName = "", "", ";database=" & DBName) & IIf(password = "", "", ";pwd=" & password)
        End Get
        
        Set(ByVal value As String)
            Dim ipos, iposPwd As Integer
            ' InStr is 1-based and returns 0 when the marker is absent. The offsets 10 and 5 used
            ' below are the lengths of ";database=" and ";pwd=".
            ipos = InStr(value, ";database=")
            iposPwd = InStr(value, ";pwd=")
            If ipos > 0 Then
                If iposPwd > 0 Then
                    ' Either marker may come first. The earlier field ends where the later marker
                    ' starts, and the later field runs to the end. Trace for
                    ' "U;database=D1;pwd=P1": ipos 2, iposPwd 14, DBName = Mid(value, 12, 2) =
                    ' "D1", password = Mid(value, 19) = "P1", value = Left(value, 1) = "U".
                    If ipos < iposPwd Then
                        DBName = Mid(value, ipos + 10, iposPwd - ipos - 10)
                        password = Mid(value, iposPwd + 5)
                        value = Left(value, ipos - 1)
                    Else
                        ' Reverse order, e.g. "U;pwd=P1;database=D1": iposPwd 2, ipos 9, password
                        ' = Mid(value, 7, 2) = "P1", DBName = Mid(value, 19) = "D1", and the
                        ' endpoint again becomes "U".
                        DBName = Mid(value, ipos + 10)
                        password = Mid(value, iposPwd + 5, ipos - iposPwd - 5)
                        value = Left(value, iposPwd - 1)
                    End If
                Else
                    ' Only a database part is present. The password is cleared, so assigning a
                    ' string without ";pwd=" discards any earlier password.
                    DBName = Mid(value, ipos + 10)
                    value = Left(value, ipos - 1)
                    password = ""
                End If
            Else
                ' Without ";database=" the database name is cleared as well. Each assignment
                ' replaces both fields rather than merging with earlier values.
                DBName = ""
                If iposPwd > 0 Then
                    password = Mid(value, iposPwd + 5)
                    value = Left(value, iposPwd - 1)
                Else
                    password = ""
                End If
            End If

            ' MyBase.Url still holds the previous endpoint here. If that endpoint was local,
            ' default credentials were only switched on automatically, and the new endpoint is not
            ' local, they are switched off. Writing MyBase directly, rather than the shadowing
            ' property, keeps the flag False. This must run before MyBase.Url is overwritten
            ' below, or the old-endpoint test would see the new value.
            If (IsLocalFileSystemWebService(MyBase.Url) = True AndAlso _
               Me.useDefaultCredentialsSetExplicitly = False AndAlso _
               Not Me.IsLocalFileSystemWebService(value)) Then


                MyBase.UseDefaultCredentials = False

            End If

            ' Only the text before the first marker becomes the SOAP endpoint that Invoke posts
            ' to.
            MyBase.Url = value
        End Set
    End Property
    ''' <summary>
    ''' Writable from outside, so a caller can mark the connection Open without the round trip that
    ''' Open performs.
    ''' </summary>
    Public Property State() As ConnectionState
        Get
            Return m_State
        End Get
        Set(ByVal value As ConnectionState)
            m_State = value
        End Set
    End Property
    ''' <summary>
    ''' Encrypts strInput with DESCryptoServiceProvider in its default CBC mode with PKCS7 padding.
    ''' All three strings become bytes through Encoding.Default, the system ANSI code page, so
    ''' non-ASCII text can give different results on machines with other code pages. DES needs an
    ''' 8-byte key and IV; other lengths make CreateEncryptor throw.
    ''' </summary>
    Private Function Encrypt(ByVal strInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim inputByteArray() As Byte
        inputByteArray = System.Text.Encoding.Default.GetBytes(strInput) 'Returns the encoded bytes

        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
        Dim ms As New System.IO.MemoryStream

        ' The CryptoStream writes ciphertext into the MemoryStream as plaintext is pushed through
        ' it in Write mode.
        Dim cs As New System.Security.Cryptography.CryptoStream(ms, des. _
             CreateEncryptor(System.Text.Encoding.Default.GetBytes(rgbKey), _
                             System.Text.Encoding.Default.GetBytes(rgbIV)), _
                 System.Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock pads and writes the last block. Without it the MemoryStream would lack
        ' the final block and the Base64 text would be short.
        cs.FlushFinalBlock()

        ' ms.ToArray returns all written bytes whatever the stream position. Base64 lets the
        ' ciphertext travel as an ordinary SOAP string argument.
        Return Convert.ToBase64String(ms.ToArray)
    End Function
    ''' <summary>
    ''' Builds the password argument that the operations send: the stored password followed by
    ''' str_encrypt, encrypted with the key and IV literals below. Open sends the same str_encrypt
    ''' text as the encrypt argument, so the two always form a pair.
    ''' </summary>
    Public Function getPassword(ByVal str_encrypt As String) As String
        Return Encrypt(password & str_encrypt, "YOUR_KEY", "YOUR_IV_")
    End Function

    ''' <summary>
    ''' Tests the connection by running "Select 1" through GetSingleValue with the DBName field and
    ''' an empty TransID. The current time text is the encrypt argument, so the encrypted password
    ''' changes on every call. That text follows the current culture's date format. A SoapException
    ''' from Invoke passes through and leaves State unchanged.
    ''' </summary>
    Public Sub Open()
        Dim date_encrypt As String
        Dim pwd_encrypt As String
        date_encrypt = DateTime.Now.ToString
        pwd_encrypt = getPassword(date_encrypt)
        ' With Option Strict Off, the Object result is compared late-bound. Any value that
        ' converts to 1, such as an Integer or Long 1, counts as success. Anything else throws a
        ' plain Exception and State stays as it was.
        If GetSingleValue(DBName, "Select 1", "", date_encrypt, pwd_encrypt) = 1 Then
            m_State = ConnectionState.Open
        Else
            Throw New Exception("db conection error!")
        End If
    End Sub
    ''' <summary>
    ''' Makes no service call and releases nothing on the server; only the local flag changes.
    ''' </summary>
    Public Sub Close()
        m_State = ConnectionState.Closed
    End Sub
    
    ''' <summary>
    ''' Shadows the base property so that every assignment through this class records
    ''' useDefaultCredentialsSetExplicitly = True, which stops the ConnectionString setter from
    ''' overriding it. An assignment through a SoapHttpClientProtocol-typed reference reaches the
    ''' base property directly and leaves the flag as it was.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set(ByVal value As Boolean)
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    ''' <summary>
    ''' Each event is raised from its OnXxxOperationCompleted handler. The base class posts that
    ''' handler through the synchronization context captured when the Async call started, which in a
    ''' Windows Forms app is the UI thread.
    ''' </summary>
    Public Event SetCommandTimeoutCompleted As SetCommandTimeoutCompletedEventHandler
    
    Public Event GetDataSetCompleted As GetDataSetCompletedEventHandler
    
    Public Event GetSingleValueCompleted As GetSingleValueCompletedEventHandler
    
    Public Event ExecuteCompleted As ExecuteCompletedEventHandler
    
    Public Event ExecuteWithParasCompleted As ExecuteWithParasCompletedEventHandler
    
    Public Event ExecuteProcedureCompleted As ExecuteProcedureCompletedEventHandler
    
    Public Event ExecuteProcedureWithResultCompleted As ExecuteProcedureWithResultCompletedEventHandler
    
    Public Event CopyDataCompleted As CopyDataCompletedEventHandler
    
    Public Event ValiditySQLCompleted As ValiditySQLCompletedEventHandler
    
    Public Event BeginTransCompleted As BeginTransCompletedEventHandler
    
    Public Event CommitTransCompleted As CommitTransCompletedEventHandler
    
    Public Event RollbackTransCompleted As RollbackTransCompletedEventHandler
    
    Public Event ExecuteMethodCompleted As ExecuteMethodCompletedEventHandler
    
    Public Event ExecuteMethodWithResultCompleted As ExecuteMethodWithResultCompletedEventHandler
    
    ''' <summary>
    ''' Document/literal wrapped style: the arguments become child elements named after these
    ''' parameters, and the SOAP action header carries the operation name. SOAP faults from the
    ''' service surface as SoapException thrown by Invoke.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/SetCommandTimeout", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub SetCommandTimeout(ByVal CommandTimeout As Integer, ByVal encrypt As String, ByVal password As String)
        ' No result is read because this operation returns nothing. The password argument here
        ' hides the field of the same name.
        Me.Invoke("SetCommandTimeout", New Object() {CommandTimeout, encrypt, password})
    End Sub
    
    ''' <summary>
    ''' Passes Nothing as userState, so the completion event carries no caller state.
    ''' </summary>
    Public Overloads Sub SetCommandTimeoutAsync(ByVal CommandTimeout As Integer, ByVal encrypt As String, ByVal password As String)
        Me.SetCommandTimeoutAsync(CommandTimeout, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' The callback delegate is created once and cached in its field. userState is returned in the
    ''' event args and is also the key that CancelAsync matches.
    ''' </summary>
    Public Overloads Sub SetCommandTimeoutAsync(ByVal CommandTimeout As Integer, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.SetCommandTimeoutOperationCompleted Is Nothing) Then
            Me.SetCommandTimeoutOperationCompleted = AddressOf Me.OnSetCommandTimeoutOperationCompleted
        End If
        Me.InvokeAsync("SetCommandTimeout", New Object() {CommandTimeout, encrypt, password}, Me.SetCommandTimeoutOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Runs when the asynchronous call finishes, with or without error. Since this operation has no
    ''' result, the base class args are reduced to a plain AsyncCompletedEventArgs.
    ''' </summary>
    Private Sub OnSetCommandTimeoutOperationCompleted(ByVal arg As Object)
        ' SetCommandTimeoutCompletedEvent is the delegate field Visual Basic declares implicitly
        ' for the event. It is Nothing when no handler is attached, and then no args are built.
        If (Not (Me.SetCommandTimeoutCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SetCommandTimeoutCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking call that sends a SELECT text and receives a DataSet deserialized from the
    ''' response. The DBName and password parameters hide the class fields, so the caller must
    ''' supply them; the ConnectionString values are not used.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/GetDataSet", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetDataSet(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("GetDataSet", New Object() {DBName, SelectCommandText, TransID, encrypt, password})
        ' Element 0 of the results holds the return value. A Nothing result passes through CType
        ' as Nothing, while a value of another type throws InvalidCastException.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    ''' <summary>
    ''' Convenience overload without caller state; the result arrives through GetDataSetCompleted.
    ''' </summary>
    Public Overloads Sub GetDataSetAsync(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.GetDataSetAsync(DBName, SelectCommandText, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Same argument order as the blocking form. Changing one without the other breaks the
    ''' positional mapping Invoke relies on.
    ''' </summary>
    Public Overloads Sub GetDataSetAsync(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.GetDataSetOperationCompleted Is Nothing) Then
            Me.GetDataSetOperationCompleted = AddressOf Me.OnGetDataSetOperationCompleted
        End If
        Me.InvokeAsync("GetDataSet", New Object() {DBName, SelectCommandText, TransID, encrypt, password}, Me.GetDataSetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Passes the raw Results array to the typed args along with Error, Cancelled and UserState.
    ''' </summary>
    Private Sub OnGetDataSetOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetDataSetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetDataSetCompleted(Me, New GetDataSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Returns the first result element untouched as Object, so the caller handles its runtime
    ''' type. Open relies on this for its comparison with 1.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/GetSingleValue", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetSingleValue(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As Object
        ' Open calls this synchronously, so a slow service blocks the calling thread for the whole
        ' request.
        Dim results() As Object = Me.Invoke("GetSingleValue", New Object() {DBName, SelectCommandText, TransID, encrypt, password})
        Return results(0)
    End Function
    
    ''' <summary>
    ''' Overload without caller state for GetSingleValue.
    ''' </summary>
    Public Overloads Sub GetSingleValueAsync(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.GetSingleValueAsync(DBName, SelectCommandText, TransID, encrypt, password, Nothing)
    End Sub
    
    Public Overloads Sub GetSingleValueAsync(ByVal DBName As String, ByVal SelectCommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.GetSingleValueOperationCompleted Is Nothing) Then
            Me.GetSingleValueOperationCompleted = AddressOf Me.OnGetSingleValueOperationCompleted
        End If
        ' The object array order must match the five parameters of the blocking GetSingleValue.
        Me.InvokeAsync("GetSingleValue", New Object() {DBName, SelectCommandText, TransID, encrypt, password}, Me.GetSingleValueOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raised only when GetSingleValueCompleted has at least one handler.
    ''' </summary>
    Private Sub OnGetSingleValueOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetSingleValueCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetSingleValueCompleted(Me, New GetSingleValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends a non-query command text and returns the service's Integer reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/Execute", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Execute(ByVal DBName As String, ByVal CommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As Integer
        Dim results() As Object = Me.Invoke("Execute", New Object() {DBName, CommandText, TransID, encrypt, password})
        ' CType turns a Nothing result into 0 and throws when the value cannot convert to Integer.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub ExecuteAsync(ByVal DBName As String, ByVal CommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteAsync(DBName, CommandText, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' The completion delegate is cached after the first call, so repeated ExecuteAsync calls share
    ''' one callback.
    ''' </summary>
    Public Overloads Sub ExecuteAsync(ByVal DBName As String, ByVal CommandText As String, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteOperationCompleted Is Nothing) Then
            Me.ExecuteOperationCompleted = AddressOf Me.OnExecuteOperationCompleted
        End If
        Me.InvokeAsync("Execute", New Object() {DBName, CommandText, TransID, encrypt, password}, Me.ExecuteOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Wraps the base class results for ExecuteCompleted; Error holds any SOAP failure instead of
    ''' an exception being thrown.
    ''' </summary>
    Private Sub OnExecuteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteCompleted(Me, New ExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Like Execute, with a SqlParameter array serialized into the request as the third element,
    ''' between CommandText and TransID.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ExecuteWithParas", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExecuteWithParas(ByVal DBName As String, ByVal CommandText As String, ByVal paras() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As Integer
        ' The paras array is placed in the object array by position, matching the method's
        ' parameter order.
        Dim results() As Object = Me.Invoke("ExecuteWithParas", New Object() {DBName, CommandText, paras, TransID, encrypt, password})
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub ExecuteWithParasAsync(ByVal DBName As String, ByVal CommandText As String, ByVal paras() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteWithParasAsync(DBName, CommandText, paras, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Same seven-slot layout as the blocking form, plus userState for cancellation and event
    ''' matching.
    ''' </summary>
    Public Overloads Sub ExecuteWithParasAsync(ByVal DBName As String, ByVal CommandText As String, ByVal paras() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteWithParasOperationCompleted Is Nothing) Then
            Me.ExecuteWithParasOperationCompleted = AddressOf Me.OnExecuteWithParasOperationCompleted
        End If
        Me.InvokeAsync("ExecuteWithParas", New Object() {DBName, CommandText, paras, TransID, encrypt, password}, Me.ExecuteWithParasOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raised only when ExecuteWithParasCompleted has handlers.
    ''' </summary>
    Private Sub OnExecuteWithParasOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteWithParasCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteWithParasCompleted(Me, New ExecuteWithParasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Calls a named procedure with the given parameter array and returns the service's String
    ''' reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ExecuteProcedure", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExecuteProcedure(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As String
        Dim results() As Object = Me.Invoke("ExecuteProcedure", New Object() {DBName, ProcedureName, para, TransID, encrypt, password})
        ' A Nothing result stays Nothing after CType to String.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub ExecuteProcedureAsync(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteProcedureAsync(DBName, ProcedureName, para, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous procedure call; completion is reported through ExecuteProcedureCompleted.
    ''' </summary>
    Public Overloads Sub ExecuteProcedureAsync(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteProcedureOperationCompleted Is Nothing) Then
            Me.ExecuteProcedureOperationCompleted = AddressOf Me.OnExecuteProcedureOperationCompleted
        End If
        Me.InvokeAsync("ExecuteProcedure", New Object() {DBName, ProcedureName, para, TransID, encrypt, password}, Me.ExecuteProcedureOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Builds ExecuteProcedureCompletedEventArgs from the results array and status.
    ''' </summary>
    Private Sub OnExecuteProcedureOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteProcedureCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteProcedureCompleted(Me, New ExecuteProcedureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same arguments as ExecuteProcedure, but the reply is deserialized as a DataSet.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ExecuteProcedureWithResult", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExecuteProcedureWithResult(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("ExecuteProcedureWithResult", New Object() {DBName, ProcedureName, para, TransID, encrypt, password})
        ' Throws InvalidCastException if element 0 is not a DataSet.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    Public Overloads Sub ExecuteProcedureWithResultAsync(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteProcedureWithResultAsync(DBName, ProcedureName, para, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Async form of ExecuteProcedureWithResult; the delegate field is filled on first use.
    ''' </summary>
    Public Overloads Sub ExecuteProcedureWithResultAsync(ByVal DBName As String, ByVal ProcedureName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteProcedureWithResultOperationCompleted Is Nothing) Then
            Me.ExecuteProcedureWithResultOperationCompleted = AddressOf Me.OnExecuteProcedureWithResultOperationCompleted
        End If
        Me.InvokeAsync("ExecuteProcedureWithResult", New Object() {DBName, ProcedureName, para, TransID, encrypt, password}, Me.ExecuteProcedureWithResultOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' No event args are built when ExecuteProcedureWithResultCompleted has no handlers.
    ''' </summary>
    Private Sub OnExecuteProcedureWithResultOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteProcedureWithResultCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteProcedureWithResultCompleted(Me, New ExecuteProcedureWithResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Carries the most arguments: eleven values in this exact order, including two key field/value
    ''' pairs and the ExceptImageField flag.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/CopyData", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CopyData(ByVal DBName As String, ByVal Table As String, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String, ByVal KeyField2 As String, ByVal NewKeyValue2 As String, ByVal ExceptImageField As Boolean, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As Boolean
        Dim results() As Object = Me.Invoke("CopyData", New Object() {DBName, Table, Filter, KeyField, NewKeyValue, KeyField2, NewKeyValue2, ExceptImageField, TransID, encrypt, password})
        ' A Nothing result converts to False through CType to Boolean.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub CopyDataAsync(ByVal DBName As String, ByVal Table As String, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String, ByVal KeyField2 As String, ByVal NewKeyValue2 As String, ByVal ExceptImageField As Boolean, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.CopyDataAsync(DBName, Table, Filter, KeyField, NewKeyValue, KeyField2, NewKeyValue2, ExceptImageField, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' The object array repeats the eleven arguments in signature order.
    ''' </summary>
    Public Overloads Sub CopyDataAsync(ByVal DBName As String, ByVal Table As String, ByVal Filter As String, ByVal KeyField As String, ByVal NewKeyValue As String, ByVal KeyField2 As String, ByVal NewKeyValue2 As String, ByVal ExceptImageField As Boolean, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.CopyDataOperationCompleted Is Nothing) Then
            Me.CopyDataOperationCompleted = AddressOf Me.OnCopyDataOperationCompleted
        End If
        Me.InvokeAsync("CopyData", New Object() {DBName, Table, Filter, KeyField, NewKeyValue, KeyField2, NewKeyValue2, ExceptImageField, TransID, encrypt, password}, Me.CopyDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Reports CopyData completion with the raw Boolean result inside the results array.
    ''' </summary>
    Private Sub OnCopyDataOperationCompleted(ByVal arg As Object)
        If (Not (Me.CopyDataCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CopyDataCompleted(Me, New CopyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no TransID, so this signature cannot tie the check to a transaction.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ValiditySQL", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ValiditySQL(ByVal DBName As String, ByVal CommandText As String, ByVal encrypt As String, ByVal password As String) As String
        ' Four arguments only: DBName, CommandText, encrypt and password.
        Dim results() As Object = Me.Invoke("ValiditySQL", New Object() {DBName, CommandText, encrypt, password})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub ValiditySQLAsync(ByVal DBName As String, ByVal CommandText As String, ByVal encrypt As String, ByVal password As String)
        Me.ValiditySQLAsync(DBName, CommandText, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Async form with the same four arguments plus userState.
    ''' </summary>
    Public Overloads Sub ValiditySQLAsync(ByVal DBName As String, ByVal CommandText As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ValiditySQLOperationCompleted Is Nothing) Then
            Me.ValiditySQLOperationCompleted = AddressOf Me.OnValiditySQLOperationCompleted
        End If
        Me.InvokeAsync("ValiditySQL", New Object() {DBName, CommandText, encrypt, password}, Me.ValiditySQLOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raised only when ValiditySQLCompleted has handlers.
    ''' </summary>
    Private Sub OnValiditySQLOperationCompleted(ByVal arg As Object)
        If (Not (Me.ValiditySQLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ValiditySQLCompleted(Me, New ValiditySQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Needs the database name and credential pair, unlike CommitTrans and RollbackTrans. Its
    ''' String reply comes back as element 0.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/BeginTrans", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BeginTrans(ByVal DBName As String, ByVal encrypt As String, ByVal password As String) As String
        Dim results() As Object = Me.Invoke("BeginTrans", New Object() {DBName, encrypt, password})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub BeginTransAsync(ByVal DBName As String, ByVal encrypt As String, ByVal password As String)
        Me.BeginTransAsync(DBName, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Asynchronous BeginTrans; the String reply is delivered through BeginTransCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub BeginTransAsync(ByVal DBName As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.BeginTransOperationCompleted Is Nothing) Then
            Me.BeginTransOperationCompleted = AddressOf Me.OnBeginTransOperationCompleted
        End If
        Me.InvokeAsync("BeginTrans", New Object() {DBName, encrypt, password}, Me.BeginTransOperationCompleted, userState)
    End Sub
    
    Private Sub OnBeginTransOperationCompleted(ByVal arg As Object)
        If (Not (Me.BeginTransCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BeginTransCompleted(Me, New BeginTransCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends only TransID, with no database name or encrypt/password pair.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/CommitTrans", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CommitTrans(ByVal TransID As String) As String
        Dim results() As Object = Me.Invoke("CommitTrans", New Object() {TransID})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub CommitTransAsync(ByVal TransID As String)
        Me.CommitTransAsync(TransID, Nothing)
    End Sub
    
    ''' <summary>
    ''' Single-argument async call; userState still identifies it for CancelAsync.
    ''' </summary>
    Public Overloads Sub CommitTransAsync(ByVal TransID As String, ByVal userState As Object)
        If (Me.CommitTransOperationCompleted Is Nothing) Then
            Me.CommitTransOperationCompleted = AddressOf Me.OnCommitTransOperationCompleted
        End If
        Me.InvokeAsync("CommitTrans", New Object() {TransID}, Me.CommitTransOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raised only when CommitTransCompleted has handlers.
    ''' </summary>
    Private Sub OnCommitTransOperationCompleted(ByVal arg As Object)
        If (Not (Me.CommitTransCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CommitTransCompleted(Me, New CommitTransCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Like CommitTrans, the request carries only TransID.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/RollbackTrans", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RollbackTrans(ByVal TransID As String) As String
        Dim results() As Object = Me.Invoke("RollbackTrans", New Object() {TransID})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub RollbackTransAsync(ByVal TransID As String)
        Me.RollbackTransAsync(TransID, Nothing)
    End Sub
    
    ''' <summary>
    ''' Async rollback with a cached callback delegate.
    ''' </summary>
    Public Overloads Sub RollbackTransAsync(ByVal TransID As String, ByVal userState As Object)
        If (Me.RollbackTransOperationCompleted Is Nothing) Then
            Me.RollbackTransOperationCompleted = AddressOf Me.OnRollbackTransOperationCompleted
        End If
        Me.InvokeAsync("RollbackTrans", New Object() {TransID}, Me.RollbackTransOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Wraps results for RollbackTransCompleted.
    ''' </summary>
    Private Sub OnRollbackTransOperationCompleted(ByVal arg As Object)
        If (Not (Me.RollbackTransCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RollbackTransCompleted(Me, New RollbackTransCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends a method name with a parameter array; the reply is returned as String.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ExecuteMethod", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExecuteMethod(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As String
        Dim results() As Object = Me.Invoke("ExecuteMethod", New Object() {DBName, MethodName, para, TransID, encrypt, password})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub ExecuteMethodAsync(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteMethodAsync(DBName, MethodName, para, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Async form of ExecuteMethod with identical argument order.
    ''' </summary>
    Public Overloads Sub ExecuteMethodAsync(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteMethodOperationCompleted Is Nothing) Then
            Me.ExecuteMethodOperationCompleted = AddressOf Me.OnExecuteMethodOperationCompleted
        End If
        Me.InvokeAsync("ExecuteMethod", New Object() {DBName, MethodName, para, TransID, encrypt, password}, Me.ExecuteMethodOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raised only when ExecuteMethodCompleted has handlers.
    ''' </summary>
    Private Sub OnExecuteMethodOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteMethodCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteMethodCompleted(Me, New ExecuteMethodCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same request shape as ExecuteMethod, but the reply is deserialized as a DataSet.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.valdalor.cn/ExecuteMethodWithResult", RequestNamespace:="http://www.valdalor.cn", ResponseNamespace:="http://www.valdalor.cn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExecuteMethodWithResult(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String) As System.Data.DataSet
        Dim results() As Object = Me.Invoke("ExecuteMethodWithResult", New Object() {DBName, MethodName, para, TransID, encrypt, password})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    Public Overloads Sub ExecuteMethodWithResultAsync(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String)
        Me.ExecuteMethodWithResultAsync(DBName, MethodName, para, TransID, encrypt, password, Nothing)
    End Sub
    
    ''' <summary>
    ''' Async form; completion comes through ExecuteMethodWithResultCompleted.
    ''' </summary>
    Public Overloads Sub ExecuteMethodWithResultAsync(ByVal DBName As String, ByVal MethodName As String, ByVal para() As SqlParameter, ByVal TransID As String, ByVal encrypt As String, ByVal password As String, ByVal userState As Object)
        If (Me.ExecuteMethodWithResultOperationCompleted Is Nothing) Then
            Me.ExecuteMethodWithResultOperationCompleted = AddressOf Me.OnExecuteMethodWithResultOperationCompleted
        End If
        Me.InvokeAsync("ExecuteMethodWithResult", New Object() {DBName, MethodName, para, TransID, encrypt, password}, Me.ExecuteMethodWithResultOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Builds typed args from Results, Error, Cancelled and UserState.
    ''' </summary>
    Private Sub OnExecuteMethodWithResultOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExecuteMethodWithResultCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExecuteMethodWithResultCompleted(Me, New ExecuteMethodWithResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Forwards to the base class. userState must be the same object passed to an Async call; that
    ''' call's completion event then reports Cancelled as True.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' True only for an absolute URL on localhost whose port is 1024 or above. Nothing or an empty
    ''' string returns False before any parsing.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' New Uri throws UriFormatException for a relative or malformed string. The constructor
        ' checks its argument this way, and the setter does too when its first two conditions
        ' hold.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class
