' A SOAP client proxy for a mail forwarding web service, along with the data types it serializes.
' Login sends an application name, a password, an account number and a machine code, and gets back
' a SwMailForwardLoginResults. SendMailForward takes an instance of that same type together with a
' SwMailForwardMailMessage and returns the service's string reply. Each operation comes in three
' forms: blocking, Begin/End, and event-based Async. The Async forms raise completion events whose
' Result property rethrows any failure. The proxy also records whether the caller set
' UseDefaultCredentials, so that moving the Url from a local high-port host to another host can
' turn default credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MailForwardRef
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SwMailForwardServiceSoap", [Namespace]:="http://www.ralvinix.com/MailForward")>  _
    Partial Public Class SwMailForwardService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first LoginAsync call and reused by every later one.
        ''' </summary>
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Created on the first SendMailForwardAsync call and reused by every later one.
        ''' </summary>
        Private SendMailForwardOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller assigns UseDefaultCredentials, or when the constructor's URL is not
        ''' a local high-port host. While it is false, the Url setter may switch default credentials
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The default URL names localhost with no port, so Uri reports the http default of 80.
        ''' IsLocalFileSystemWebService therefore returns false, the Else branch runs, and the
        ''' explicit flag becomes true.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigning through Me goes into the Shadows setter below, not straight to the base
            ' property.
            Me.Url = "http://localhost/MailForward/MailForward.asmx"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that a change of endpoint can adjust credentials. For example,
        ''' moving from localhost:8080 to a remote host clears default credentials, unless the
        ''' caller had set them explicitly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' This tests the old MyBase.Url, so the check has to run before the new value is
                ' stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every assignment is recorded, which stops the Url
        ''' setter from overriding the caller's choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value goes directly to the base, skipping the Url logic.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        Public Event SendMailForwardCompleted As SendMailForwardCompletedEventHandler
        
        ''' <summary>
        ''' Blocking call. The array order must match the service's parameter order, and element 0
        ''' of the reply is the login results object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.ralvinix.com/MailForward/Login", RequestNamespace:="http://www.ralvinix.com/MailForward", ResponseNamespace:="http://www.ralvinix.com/MailForward", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal strApplicationName As String, ByVal strApplicationPassword As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String) As SwMailForwardLoginResults
            Dim results() As Object = Me.Invoke("Login", New Object() {strApplicationName, strApplicationPassword, intClaptonAccountNumber, strClaptonMachineCode})
            Return CType(results(0),SwMailForwardLoginResults)
        End Function
        
        ''' <summary>
        ''' Starts the call without blocking. The returned IAsyncResult must later be passed to
        ''' EndLogin.
        ''' </summary>
        Public Function BeginLogin(ByVal strApplicationName As String, ByVal strApplicationPassword As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Login", New Object() {strApplicationName, strApplicationPassword, intClaptonAccountNumber, strClaptonMachineCode}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the call started by BeginLogin if it is still running, and returns the same
        ''' element 0 that Login would.
        ''' </summary>
        Public Function EndLogin(ByVal asyncResult As System.IAsyncResult) As SwMailForwardLoginResults
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),SwMailForwardLoginResults)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state. Note that passing the same state as a still-running
        ''' call would clash with it.
        ''' </summary>
        Public Overloads Sub LoginAsync(ByVal strApplicationName As String, ByVal strApplicationPassword As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String)
            Me.LoginAsync(strApplicationName, strApplicationPassword, intClaptonAccountNumber, strClaptonMachineCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' The outcome arrives through OnLoginOperationCompleted, and userState identifies this
        ''' call to CancelAsync.
        ''' </summary>
        Public Overloads Sub LoginAsync(ByVal strApplicationName As String, ByVal strApplicationPassword As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String, ByVal userState As Object)
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            Me.InvokeAsync("Login", New Object() {strApplicationName, strApplicationPassword, intClaptonAccountNumber, strClaptonMachineCode}, Me.LoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion from InvokeAsync, which passes it as an
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the implicit backing field of the LoginCompleted event. When
            ' no handler is attached, the outcome is dropped.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged, so handlers
                ' must check Error before reading Result.
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the login results object back with the message and returns the service's reply
        ''' string from element 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.ralvinix.com/MailForward/SendMailForward", RequestNamespace:="http://www.ralvinix.com/MailForward", ResponseNamespace:="http://www.ralvinix.com/MailForward", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMailForward(ByVal loginResults As SwMailForwardLoginResults, ByVal mailMessage As SwMailForwardMailMessage) As String
            Dim results() As Object = Me.Invoke("SendMailForward", New Object() {loginResults, mailMessage})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the send without blocking. Pair it with EndSendMailForward using the returned
        ''' IAsyncResult.
        ''' </summary>
        Public Function BeginSendMailForward(ByVal loginResults As SwMailForwardLoginResults, ByVal mailMessage As SwMailForwardMailMessage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SendMailForward", New Object() {loginResults, mailMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the call started by BeginSendMailForward if it is still running, and returns
        ''' its reply string.
        ''' </summary>
        Public Function EndSendMailForward(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub SendMailForwardAsync(ByVal loginResults As SwMailForwardLoginResults, ByVal mailMessage As SwMailForwardMailMessage)
            Me.SendMailForwardAsync(loginResults, mailMessage, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as LoginAsync, but the completion is routed through
        ''' OnSendMailForwardOperationCompleted.
        ''' </summary>
        Public Overloads Sub SendMailForwardAsync(ByVal loginResults As SwMailForwardLoginResults, ByVal mailMessage As SwMailForwardMailMessage, ByVal userState As Object)
            If (Me.SendMailForwardOperationCompleted Is Nothing) Then
                Me.SendMailForwardOperationCompleted = AddressOf Me.OnSendMailForwardOperationCompleted
            End If
            Me.InvokeAsync("SendMailForward", New Object() {loginResults, mailMessage}, Me.SendMailForwardOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendMailForwardOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached.
            If (Not (Me.SendMailForwardCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw outcome so that Result can either rethrow the error or return the
                ' string.
                RaiseEvent SendMailForwardCompleted(Me, New SendMailForwardCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels a pending Async call started with the same userState. Calls started through
        ''' Begin are not affected.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns true only when the host is localhost, compared case-insensitively, and the port
        ''' is 1024 or above. For example, localhost:8080 gives true, while localhost on the default
        ''' port 80 gives false. A Nothing URL returns false before parsing, but a relative URL
        ''' makes the Uri constructor throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The port test comes first, and the host comparison ignores case, so LOCALHOST:5000
            ' also qualifies.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.ralvinix.com/MailForward")>  _
    Partial Public Class SwMailForwardLoginResults
        
        ''' <summary>
        ''' These are backing fields for the properties below. XmlSerializer reads and writes
        ''' through those properties, so the whole object travels both ways: Login returns it and
        ''' SendMailForward sends it back.
        ''' </summary>
        Private loginSucceededField As Boolean
        
        Private loginErrorMessageField As String
        
        Private applicationNameField As String
        
        Private claptonAccountNumberField As Integer
        
        Private claptonMachineCodeField As String
        
        Private companyNameField As String
        
        Private userNameField As String
        
        Private ftpUrlField As String
        
        Private ftpUserIdField As String
        
        Private ftpPasswordField As String
        
        Private uploadFileNameField As String
        
        Private maxAttachmentSizeField As Integer
        
        Private validationKeyField As String
        
        ''' <summary>
        ''' Each property below only reads or writes its field, with no checks, so Nothing values
        ''' are kept as they are.
        ''' </summary>
        Public Property LoginSucceeded() As Boolean
            Get
                Return Me.loginSucceededField
            End Get
            Set
                Me.loginSucceededField = value
            End Set
        End Property
        
        Public Property LoginErrorMessage() As String
            Get
                Return Me.loginErrorMessageField
            End Get
            Set
                Me.loginErrorMessageField = value
            End Set
        End Property
        
        Public Property ApplicationName() As String
            Get
                Return Me.applicationNameField
            End Get
            Set
                Me.applicationNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is an Integer here, like the account number parameter that Login takes.
        ''' </summary>
        Public Property ClaptonAccountNumber() As Integer
            Get
                Return Me.claptonAccountNumberField
            End Get
            Set
                Me.claptonAccountNumberField = value
            End Set
        End Property
        
        Public Property ClaptonMachineCode() As String
            Get
                Return Me.claptonMachineCodeField
            End Get
            Set
                Me.claptonMachineCodeField = value
            End Set
        End Property
        
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        Public Property FtpUrl() As String
            Get
                Return Me.ftpUrlField
            End Get
            Set
                Me.ftpUrlField = value
            End Set
        End Property
        
        Public Property FtpUserId() As String
            Get
                Return Me.ftpUserIdField
            End Get
            Set
                Me.ftpUserIdField = value
            End Set
        End Property
        
        Public Property FtpPassword() As String
            Get
                Return Me.ftpPasswordField
            End Get
            Set
                Me.ftpPasswordField = value
            End Set
        End Property
        
        Public Property UploadFileName() As String
            Get
                Return Me.uploadFileNameField
            End Get
            Set
                Me.uploadFileNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An Integer filled in by the service. No units or limits are applied on this side.
        ''' </summary>
        Public Property MaxAttachmentSize() As Integer
            Get
                Return Me.maxAttachmentSizeField
            End Get
            Set
                Me.maxAttachmentSizeField = value
            End Set
        End Property
        
        Public Property ValidationKey() As String
            Get
                Return Me.validationKeyField
            End Get
            Set
                Me.validationKeyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Serialized by member name, Text or Html. Because Text is the zero value, a message whose
    ''' BodyFormat is never set goes out as Text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.ralvinix.com/MailForward")>  _
    Public Enum MailFormat
        
        Text
        
        Html
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.ralvinix.com/MailForward")>  _
    Partial Public Class SwMailForwardMailMessage
        
        ''' <summary>
        ''' Each recipient field is a single string, and nothing on this side splits or validates
        ''' it.
        ''' </summary>
        Private toField As String
        
        Private fromField As String
        
        Private subjectField As String
        
        Private ccField As String
        
        Private bccField As String
        
        Private bodyField As String
        
        ''' <summary>
        ''' Defaults to Text when left unset.
        ''' </summary>
        Private bodyFormatField As MailFormat
        
        ''' <summary>
        ''' Holds only a file name string; no file content is stored in this object.
        ''' </summary>
        Private attachmentFileNameField As String
        
        ''' <summary>
        ''' Brackets are needed because To is a keyword in Visual Basic.
        ''' </summary>
        Public Property [To]() As String
            Get
                Return Me.toField
            End Get
            Set
                Me.toField = value
            End Set
        End Property
        
        Public Property From() As String
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
            End Set
        End Property
        
        Public Property Subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
            End Set
        End Property
        
        Public Property Cc() As String
            Get
                Return Me.ccField
            End Get
            Set
                Me.ccField = value
            End Set
        End Property
        
        Public Property Bcc() As String
            Get
                Return Me.bccField
            End Get
            Set
                Me.bccField = value
            End Set
        End Property
        
        Public Property Body() As String
            Get
                Return Me.bodyField
            End Get
            Set
                Me.bodyField = value
            End Set
        End Property
        
        Public Property BodyFormat() As MailFormat
            Get
                Return Me.bodyFormatField
            End Get
            Set
                Me.bodyFormatField = value
            End Set
        End Property
        
        Public Property AttachmentFileName() As String
            Get
                Return Me.attachmentFileNameField
            End Get
            Set
                Me.attachmentFileNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Signature for LoginCompleted handlers, which receive the proxy as sender.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw reply array, whose element 0 is the login result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only this assembly can create one; OnLoginOperationCompleted does
        ''' so.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws when the call failed or was cancelled, so reading
        ''' Result in those cases raises an exception instead of returning a value.
        ''' </summary>
        Public ReadOnly Property Result() As SwMailForwardLoginResults
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SwMailForwardLoginResults)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Signature for SendMailForwardCompleted handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SendMailForwardCompletedEventHandler(ByVal sender As Object, ByVal e As SendMailForwardCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SendMailForwardCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw reply array, whose element 0 is the reply string.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Like the login args, this is built only inside this assembly, by
        ''' OnSendMailForwardOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws on failure or cancellation before casting element 0 to String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
