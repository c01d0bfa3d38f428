' Calls a SOAP web service over HTTP. Each operation packs its arguments into an object array in
' parameter order, passes it to Invoke with the operation name, and casts the reply array. Element
' 0 is the return value. Where a ByRef strError exists, element 1 is its returned value and is
' copied back before returning. The data classes are XML-serialized in the service namespace. The
' completed-event classes hold a reply array for asynchronous calls and check for an error before
' each result is read.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SwWebServerRef

''' <summary>
''' SOAP client of the SwWebService; callers set Url before each call.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Web.Services.WebServiceBindingAttribute(Name:="SWWebServiceSoap", [Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Partial Public Class SwWebServer
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Every SoapDocumentMethod attribute builds its SOAP action from this value plus "/" and the
    ''' operation name. Changing it or an operation name changes what the server is asked for.
    ''' </summary>
    Private Const ServiceNamespace As String = "http://tempuri.org/MaterialServerNET/SWWebServices"

    ''' <summary>
    ''' With wrapped literal style, each parameter becomes a child element named after the parameter
    ''' inside an element named after the operation. Renaming strUserID or strPassword therefore
    ''' changes the message.
    ''' </summary>
    <SoapDocumentMethodAttribute(ServiceNamespace & "/Login", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function Login(ByVal strUserID As String, ByVal strPassword As String) As SwWebServiceLoginResults
        ' A fault returned by the server surfaces from Invoke as a SoapException, not as a result.
        Dim results() As Object = Me.Invoke("Login", New Object() {strUserID, strPassword})
        Return CType(results(0), SwWebServiceLoginResults)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/LoginGetEmployeeID", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function LoginGetEmployeeID(ByVal strUserID As String, ByRef strError As String) As Integer
        ' strError is sent as well as received because a ByRef parameter is both in and out in the
        ' message. results(1) carries its value back.
        Dim results() As Object = Me.Invoke("LoginGetEmployeeID", New Object() {strUserID, strError})
        ' The out value is assigned before the cast of the return value, so it is set even if that
        ' cast throws.
        strError = CType(results(1), String)
        Return CType(results(0), Integer)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/DatabaseQueryDataset", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function DatabaseQueryDataset(ByVal UserInfo As SwWebServiceUserInfo, ByVal strDSN As String, ByVal strSQL As String, ByRef strError As String) As System.Data.DataSet
        ' The array order matches the parameter order, which is the element order the service
        ' expects.
        Dim results() As Object = Me.Invoke("DatabaseQueryDataset", New Object() {UserInfo, strDSN, strSQL, strError})
        strError = CType(results(1), String)
        Return CType(results(0), System.Data.DataSet)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/DatabaseQueryScalar", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function DatabaseQueryScalar(ByVal UserInfo As SwWebServiceUserInfo, ByVal strDSN As String, ByVal strSQL As String, ByRef strError As String) As String
        Dim results() As Object = Me.Invoke("DatabaseQueryScalar", New Object() {UserInfo, strDSN, strSQL, strError})
        strError = CType(results(1), String)
        Return CType(results(0), String)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/DatabaseQueryExecute", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function DatabaseQueryExecute(ByVal UserInfo As SwWebServiceUserInfo, ByVal strDSN As String, ByVal strSQL As String, ByRef strError As String) As Integer
        Dim results() As Object = Me.Invoke("DatabaseQueryExecute", New Object() {UserInfo, strDSN, strSQL, strError})
        strError = CType(results(1), String)
        ' CType of a Nothing element to Integer gives 0, not an exception.
        Return CType(results(0), Integer)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/PostMessage", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function PostMessage(ByVal msg As SwServerApplicationMessage) As String
        ' The message is serialized by its public fields, ID, TimeStamp, To and Subject.
        Dim results() As Object = Me.Invoke("PostMessage", New Object() {msg})
        Return CType(results(0), String)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/GetMessage", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetMessage(ByVal strTo As String, ByVal strSubject As String) As SwServerApplicationMessage
        ' The service looks up the message by the recipient and subject strings.
        Dim results() As Object = Me.Invoke("GetMessage", New Object() {strTo, strSubject})
        Return CType(results(0), SwServerApplicationMessage)
    End Function

    <SoapDocumentMethodAttribute(ServiceNamespace & "/GetServerAppSetting", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function GetServerAppSetting(ByVal strAppSetting As String) As String
        Dim results() As Object = Me.Invoke("GetServerAppSetting", New Object() {strAppSetting})
        Return CType(results(0), String)
    End Function
End Class

''' <summary>
''' XmlSerializer writes public fields, so the element names follow these field names, and renaming
''' a field changes the reply it can read.
''' </summary>
<Serializable(), XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Public Class SwWebServiceLoginResults
    Public IsValid As Boolean
    Public ErrorMsg As String
    Public UserInfo As SwWebServiceUserInfo
    Public FtpInfo As SwWebServiceFtpInfo
End Class

<Serializable(), XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Public Class SwWebServiceUserInfo
End Class

<Serializable(), XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Public Class SwWebServiceFtpInfo
End Class

<Serializable(), XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Public Class SwWebServiceFileInfo
    Public FileName As String
End Class

<Serializable(), XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
Public Class SwServerApplicationMessage
    Public ID As Integer
    Public TimeStamp As Date
    ''' <summary>
    ''' The name is bracketed because To is a VB keyword. The XML element is still named To.
    ''' </summary>
    Public [To] As String
    Public Subject As String
End Class

<System.ComponentModel.DesignerCategoryAttribute("code")>
Public Class LoginCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Element 0 is the return value, in the same order as the reply array of the synchronous
    ''' Login.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As SwWebServiceLoginResults
        Get
            ' RaiseExceptionIfNecessary throws InvalidOperationException if the call was
            ' cancelled, or a TargetInvocationException wrapping the stored error, before results
            ' is touched.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), SwWebServiceLoginResults)
        End Get
    End Property
End Class

<System.ComponentModel.DesignerCategoryAttribute("code")>
Public Class LoginGetEmployeeIDCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0), Integer)
        End Get
    End Property

    ''' <summary>
    ''' This reads element 1, the ByRef strError of the synchronous LoginGetEmployeeID, under the
    ''' same error check as Result.
    ''' </summary>
    Public ReadOnly Property strError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1), String)
        End Get
    End Property
End Class

End Namespace
