' Answers IPC calls from another studio process. CallIpc maps the command text to a
' VeltaLiaIpcCommand, runs the matching handler and wraps its output or error text in response
' XML. CopyFolders serializes the graph node behind the clipboard's tree node, with its files and
' all descendants, into a GraphNodes document. CheckOpenProject reports the open project as
' name=value pairs, and ShowStatusForm opens a status window. The form is kept in a field so later
' calls on the same instance can refuse while it is still visible.
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Graph
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Tree

Namespace Ipc
    ''' <summary>
    ''' Receives calls from another running copy of the studio on the channel that
    ''' VeltaLiaIpc.RegisterIpc sets up.
    ''' </summary>
    Public Class VeltaLiaIpcService : Inherits SwIpc.SwIpcService
        Private StatusForm As VeltaLiaFormIpcStatus

        Public Overrides Function CallIpc(ByVal strCommand As String, ByVal strParameters As String) As String
            Dim ipcResult As String = String.Empty
            Dim strError As String = String.Empty
            ' Unrecognized text parses to Unknown, which no case handles, so the caller gets a
            ' success reply with empty data.
            Dim ipcCommand As VeltaLiaIpcCommand = SwEnum.Parse(Of VeltaLiaIpcCommand)(strCommand, VeltaLiaIpcCommand.Unknown)
            Select Case ipcCommand
                Case VeltaLiaIpcCommand.CopyFolders
                    ipcResult = CopyNode(strError)
                Case VeltaLiaIpcCommand.CheckOpenProject
                    ipcResult = CheckOpenProject()
                Case VeltaLiaIpcCommand.ShowStatusForm
                    strError = ShowStatusForm(strParameters)
            End Select

            'Return the Response
            If strError <> String.Empty Then Return VeltaLiaIpcResponseMessage.CreateErrorResponse(strError)
            Return VeltaLiaIpcResponseMessage.CreateSuccessResponse(ipcResult)

        End Function

        Private Function ShowStatusForm(ByVal strParameters As String) As String
            Dim strError As String = String.Empty
            If Not StatusForm Is Nothing AndAlso StatusForm.Visible Then
                strError = "The Status Form is already displayed."
            Else
                ' Parameters arrive as pairs, e.g. "Message=Copying files" gives the message
                ' "Copying files"; a missing or empty message is refused.
                Dim paramCollection As SwParameterCollection = SwParameterCollection.FromString(strParameters, ";", "=")
                Dim message As String = paramCollection.GetParameterString("Message", "")
                If message = String.Empty Then
                    strError = "The message was not provided"
                Else
                    StatusForm = New VeltaLiaFormIpcStatus
                    StatusForm.Initialize(message)
                End If
            End If
            Return strError
        End Function

        Private Function CopyNode(ByRef strError As String) As String
            Dim strResponse As String = String.Empty

            ' Only a tree node on the clipboard can be copied; anything else, or nothing, is
            ' reported as gone.
            If VeltaLiaClipboard.CurrentObject Is Nothing OrElse Not (TypeOf VeltaLiaClipboard.CurrentObject Is VeltaLiaTreeNode) Then
                strError = "The item is no longer on the clipboard."
            Else
                Try
                    'Get The Data Node
                    Dim VeltaLiaTreeNode As VeltaLiaTreeNode = CType(VeltaLiaClipboard.CurrentObject, VeltaLiaTreeNode)
                    Dim dataNode As VeltaLiaGraphNode = VeltaLiaTreeNode.DataNode

                    'Bring Studio to the Top
                    VeltaLiaGlobals.Current.StudioForm.BringToFront()

                    'Download the files
                    strError = dataNode.DownloadAllFiles
                    ' A download failure skips serialization and leaves the response empty; the
                    ' error goes back through strError.
                    If strError <> String.Empty Then
                        Exit Try
                    End If

                    'Create the Xml Doc Containing the Xml
                    Dim xmlDoc As New XmlDocument
                    Dim xmlGraphs As XmlElement = SwXml.CreateElementNode(xmlDoc, "GraphNodes")
                    xmlDoc.AppendChild(xmlGraphs)
                    ' One GraphNodes root holds a GraphNode for the copied node, and its
                    ' descendants nest under ChildNodes.
                    ConvertGraphNodeToXml(dataNode, xmlGraphs)

                    'Set the Ouput
                    strResponse = xmlDoc.OuterXml

                Catch ex As Exception
                    ' Exceptions become error text, so the caller gets an error reply instead of a
                    ' failed call.
                    strError = ex.Message
                End Try
            End If

            'Retunr the Response
            Return strResponse
        End Function

        Private Sub ConvertGraphNodeToXml(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal xmlParent As XmlElement)
            'now create the graph
            Dim xmlGraph As XmlElement = SwXml.CreateChildElementNode(xmlParent, "GraphNode")
            SwXml.SetAttributeValue(xmlGraph, "StencilMaster", qtGraphNode.StencilMaster.StencilMasterName, True)
            SwXml.SetAttributeValue(xmlGraph, "FolderPath", qtGraphNode.FileManager.GetNodeFolderPath(False, True, ""), True)

            'Serialize the Qt Graph node
            qtGraphNode.SaveToXml(xmlGraph)

            'Refresh Files and add files to the graph
            qtGraphNode.FileManager.RefreshList()
            ' The list is refreshed first, so the exported Files element comes from a freshly
            ' built list.
            Dim xmlDoc As XmlDocument = qtGraphNode.FileManager.GetFilesXml()
            ' The Files node belongs to another XmlDocument, so it is imported deeply before it
            ' can be appended here.
            Dim xmlFiles As XmlNode = xmlGraph.OwnerDocument.ImportNode(xmlDoc.SelectSingleNode("Files"), True)
            xmlGraph.AppendChild(xmlFiles)

            'Add the child nodes
            Dim xmlChildNodes As XmlElement = SwXml.CreateChildElementNode(xmlGraph, "ChildNodes")
            ' Each child recurses into this element, which exists even with no children, so the
            ' XML nesting matches the tree depth.
            For Each childNode As VeltaLiaGraphNode In qtGraphNode.GetChildNodes()
                ConvertGraphNodeToXml(childNode, xmlChildNodes)
            Next
        End Sub

        ''' <summary>
        ''' Returns the open project as "ProjectName=...;ProjectId=..." pairs, the form the calling
        ''' side splits on ";" and "="; failure texts come back through the same return value.
        ''' </summary>
        Private Function CheckOpenProject() As String
            'Make sure we have a form
            If VeltaLiaGlobals.Current.StudioForm Is Nothing Then Return "Cannot Find the Form"

            'Get The Project
            Dim qtProject As Node.Projects.VeltaLiaProject = VeltaLiaGlobals.Current.IStudioForm.CurrentProject
            If qtProject Is Nothing Then Return "The project is empty"

            'Save Attributes
            Return "ProjectName=" & qtProject.ProjectName & ";ProjectId=" & qtProject.ProjectID

        End Function

    End Class
End Namespace
