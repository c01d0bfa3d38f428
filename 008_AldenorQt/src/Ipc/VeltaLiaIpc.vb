' Sends commands from this studio process to another running studio process over IPC and decodes
' the XML reply. RegisterIpc publishes this process's service on channel "AldenorStudio:<process
' id>" under object URI "IpcService", and callers reach another process by building the same path
' from its id. SendMessage carries a request and wraps the reply in a VeltaLiaIpcResponseMessage.
' A failure comes back either as a transport error in strError or as an "Error" status inside the
' reply, and each public command checks both. The response class also builds the reply XML on the
' serving side.
Imports System.Xml
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Types
Imports Aldenor.Xml

Namespace Ipc
    Public Class VeltaLiaIpc

        ''' <summary>
        ''' Must match the channel name and object URI used in RegisterIpc. For example, process
        ''' 4120 gives "AldenorStudio:4120/IpcService".
        ''' </summary>
        Public Shared Function GetRemoteIpcChannelObjectPath(ByVal intRemoteProcessId As Integer) As String
            Return "AldenorStudio:" & intRemoteProcessId.ToString & "/" & "IpcService"
        End Function

        Public Shared Sub RegisterIpc()
            ' The process id makes the channel name unique to each running studio, so several
            ' copies can register at once.
            Dim strIpcChannelName As String = "AldenorStudio:" & Process.GetCurrentProcess.Id.ToString
            Dim strObjectUri As String = "IpcService"
            SwIpc.RegisterIpc(strIpcChannelName, GetType(VeltaLiaIpcService), strObjectUri)
        End Sub

        Public Shared Function CallRemoteIpc(ByVal intRemoteProcessId As Integer, ByVal strCommand As String, ByVal strParameters As String, ByRef strError As String) As String
            Return SwIpc.CallIpc(GetRemoteIpcChannelObjectPath(intRemoteProcessId), strCommand, strParameters, strError)
        End Function

        Private Shared Function SendMessage(ByVal request As VeltaLiaIpcRequestMessage, ByRef strError As String) As VeltaLiaIpcResponseMessage
            'Call the Ipc
            Dim strResponse As String = CallRemoteIpc(request.ProcessId, request.Command.ToString, request.Parameters, strError)
            ' A transport error leaves no reply to parse, so Nothing is returned and strError
            ' keeps the message.
            If strError <> String.Empty Then Return Nothing

            'Create a Response Object
            Dim response As New VeltaLiaIpcResponseMessage(strResponse)

            'Return the Response
            Return response

        End Function

        Public Shared Function GetNodeToCopy(ByVal clipboardParams As VeltaLiaClipboardParameters, ByRef strError As String) As XmlDocument
            Dim request As New VeltaLiaIpcRequestMessage
            request.Command = VeltaLiaIpcCommand.CopyFolders
            request.ProcessId = clipboardParams.ProcessId
            request.Parameters = "ProjectId=" & clipboardParams.ProjectId

            'Send the Command
            Dim response As VeltaLiaIpcResponseMessage = SendMessage(request, strError)
            If response Is Nothing Then Return Nothing 'strError will be already set
            ' Errors reported by the remote process reach the caller through strError, just like
            ' transport errors. On success an empty Data section still gives Nothing, with
            ' strError left empty.
            If response.HasError Then
                strError = response.StatusMessage
                Return Nothing
            End If

            'Return the Xml
            Return response.GetDataAsXmlDocument()

        End Function

        ''' <summary>
        ''' Determines if the Node can be copied to Studio
        ''' </summary>
        ''' <param name="intProcessId"></param>
        ''' <param name="strError"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CheckOpenProject(ByVal intProcessId As Integer, ByRef strError As String) As SwParameterCollection
            Dim request As New VeltaLiaIpcRequestMessage
            request.Command = VeltaLiaIpcCommand.CheckOpenProject
            request.ProcessId = intProcessId

            'Send the Command
            Dim response As VeltaLiaIpcResponseMessage = SendMessage(request, strError)
            If response Is Nothing Then Return Nothing 'strError will be already set
            If response.HasError Then
                strError = response.StatusMessage
                Return Nothing
            End If

            'Return the Parameters
            Return response.GetDataAsParameterCollection()

        End Function

    End Class


    ''' <summary>
    ''' Holds one outgoing call: Command is sent by name and Parameters as free text, e.g.
    ''' "ProjectId=12".
    ''' </summary>
    Public Class VeltaLiaIpcRequestMessage
        Public Command As VeltaLiaIpcCommand
        Public ProcessId As Integer
        Public Parameters As String
    End Class

    Public Class VeltaLiaIpcResponseMessage
        Public Status As String = String.Empty
        Public StatusMessage As String = String.Empty
        Public Data As String = String.Empty

        Public Sub New()
            'Default Constructor
        End Sub


        Public Sub New(ByVal strXml As String)
            Dim strLoadError As String = LoadResponse(strXml)
            If strLoadError <> String.Empty Then
                Status = "Error"
                StatusMessage = strLoadError
            End If
        End Sub

        Public Function ToXml() As String
            ' Only the message is escaped and Data goes in as is, so it must already be valid
            ' element content; LoadResponse reads it back with InnerXml, so nested XML such as a
            ' GraphNodes document round-trips.
            Return "<Response>" & _
                    "<Status>" & _
                        "<Type>" & Status & "</Type>" & _
                        "<Message>" & SwString.StrXml(Me.StatusMessage) & "</Message>" & _
                    "</Status>" & _
                    "<Data>" & Me.Data & "</Data>" & _
                "</Response>"
        End Function

        ''' <summary>
        ''' Builds reply text for the serving side; CreateSuccessResponse does the same with status
        ''' "Success" and the data.
        ''' </summary>
        Public Shared Function CreateErrorResponse(ByVal strErrorMessage As String) As String
            'Create A Response that will Determine 
            Dim response As New VeltaLiaResponseMessageSwt
            response.Status = "Error"
            response.StatusMessage = strErrorMessage
            response.Data = ""
            Return response.ToXml
        End Function

        Public Shared Function CreateSuccessResponse(ByVal strData As String) As String
            'Create A Response that will Determine 
            Dim response As New VeltaLiaResponseMessageSwt
            response.Status = "Success"
            response.Data = strData
            Return response.ToXml
        End Function

        ''' <summary>
        ''' Returns the error text instead of throwing. The constructor turns that text into an
        ''' error status, so a parse failure reports through HasError and StatusMessage.
        ''' </summary>
        Public Function LoadResponse(ByVal strXml As String) As String
            Dim strError As String = String.Empty
            Try
                'Load the Xml and set the data portion
                Dim xmlDoc As New XmlDocument
                ' With no resolver, external DTDs or entities named in the reply are not fetched.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(strXml)

                Dim xmlStatus As XmlElement
                ' A missing Status or Data element leaves that field empty; an empty Status counts
                ' as no error in HasError.
                xmlStatus = xmlDoc.SelectSingleNode("Response/Status")
                If Not xmlStatus Is Nothing Then
                    Status = SwXml.GetChildNodeText(xmlStatus, "Type", "")
                    StatusMessage = SwXml.GetChildNodeText(xmlStatus, "Message", "")
                End If

                Dim xmlData As XmlElement
                xmlData = xmlDoc.SelectSingleNode("/Response/Data")
                If Not xmlData Is Nothing Then
                    Data = xmlData.InnerXml
                End If

            Catch ex As Exception
                strError = ex.Message
            End Try

            Return strError

        End Function

        Public Function HasError() As Boolean
            ' The match is exact and case-sensitive, so only the literal "Error" counts.
            Return Status = "Error"
        End Function

        Public Function GetDataAsXmlDocument() As XmlDocument
            'Create the Xml Doc
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing

            'Load the XmlDoc
            If Data = String.Empty Then Return Nothing
            ' Text without a single root element makes LoadXml throw, and this method does not
            ' catch it.
            xmlDoc.LoadXml(Data)
            Return xmlDoc

        End Function

        Public Function GetDataAsParameterCollection() As SwParameterCollection
            ' Pairs are split on ";" and names from values on "=", e.g.
            ' "ProjectName=Plant;ProjectId=7" gives two parameters.
            Return SwParameterCollection.FromString(Data, ";", "=")
        End Function

    End Class
End Namespace
