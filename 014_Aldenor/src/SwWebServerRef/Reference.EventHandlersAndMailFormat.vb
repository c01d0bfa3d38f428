' Proxy types for the SwWebServices web service's asynchronous calls: each delegate handles the
' completion event of one web method, taking the sender and the matching CompletedEventArgs that
' carries that call's result or error. MailFormat picks plain text or HTML mail and travels in the
' service's XML schema.
Imports System.CodeDom.Compiler
Imports System.Xml.Serialization

Namespace SwWebServerRef

    ''' <summary>
    ''' Every delegate here follows one naming pattern, with the method name followed by
    ''' CompletedEventHandler, paired with the same name followed by CompletedEventArgs, and that
    ''' pattern links each handler to its call.
    ''' </summary>
    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub CopyFileOnServerCompletedEventHandler(ByVal sender As Object, ByVal e As CopyFileOnServerCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub DatabaseQueryDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As DatabaseQueryDatasetCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub DatabaseQueryExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As DatabaseQueryExecuteCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub DatabaseQueryScalarCompletedEventHandler(ByVal sender As Object, ByVal e As DatabaseQueryScalarCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub GetDebugLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetDebugLogCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub GetFileListOnServerCompletedEventHandler(ByVal sender As Object, ByVal e As GetFileListOnServerCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub GetMessageCompletedEventHandler(ByVal sender As Object, ByVal e As GetMessageCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub GetServerAppSettingCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerAppSettingCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub LoginGetEmployeeIDCompletedEventHandler(ByVal sender As Object, ByVal e As LoginGetEmployeeIDCompletedEventArgs)

    ''' <summary>
    ''' XmlSerializer writes enum members by name under the given namespace, so renaming Text or
    ''' Html, or changing the namespace, breaks messages the service sends or expects. Changing the
    ''' numbers does not alter the XML.
    ''' </summary>
    <Serializable(),
     GeneratedCode("System.Xml", "4.6.1064.2"),
     XmlType([Namespace]:="http://tempuri.org/MaterialServerNET/SWWebServices")>
    Public Enum MailFormat
        Text = 0
        Html = 1
    End Enum

    ''' <summary>
    ''' Like the handlers above, this one is raised when the matching asynchronous call finishes.
    ''' </summary>
    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub PostMessageCompletedEventHandler(ByVal sender As Object, ByVal e As PostMessageCompletedEventArgs)

    <GeneratedCode("System.Web.Services", "4.6.1038.0")>
    Public Delegate Sub SendEmailCompletedEventHandler(ByVal sender As Object, ByVal e As SendEmailCompletedEventArgs)

End Namespace
