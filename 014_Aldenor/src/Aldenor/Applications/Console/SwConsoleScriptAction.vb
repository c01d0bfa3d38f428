' Describes one step of a console script: its tag, the kind of action, a message, the assembly and
' class that implement it, and its named parameters. ParseXml builds it from one XML element. The
' script runner then attaches the shared parameter objects and passes the step to its implementing
' class.
Imports Aldenor.Data
Imports Aldenor.Xml

Namespace Aldenor.Applications.Console
Public Class SwConsoleScriptAction
   Private mvarTag As String
   Private mvarAction As String
   Private mvarMessage As String
   Private mvarClassName As String
   Private mvarAssemblyName As String
   Private mvarParameters As SwParameterCollection
   Private mvarReturnValues As SwParameterCollection
   Private mvarParameterObjects As Collection
   Private mvarServer As SwServer

   Public Property Tag As String
      Get
         Return (mvarTag)
      End Get
      Set(value As String)
         mvarTag = value
      End Set
   End Property
   Public Property Action As String
      Get
         Return (mvarAction)
      End Get
      Set(value As String)
         mvarAction = value
      End Set
   End Property
   Public Property Message As String
      Get
         Return (mvarMessage)
      End Get
      Set(value As String)
         mvarMessage = value
      End Set
   End Property
   Public Property ClassName As String
      Get
         Return (mvarClassName)
      End Get
      Set(value As String)
         mvarClassName = value
      End Set
   End Property
   Public Property AssemblyName As String
      Get
         Return (mvarAssemblyName)
      End Get
      Set(value As String)
         mvarAssemblyName = value
      End Set
   End Property
   Public Property Parameters As SwParameterCollection
      Get
         Return (mvarParameters)
      End Get
      Set(value As SwParameterCollection)
         mvarParameters = value
      End Set
   End Property
   ''' <summary>
   ''' Returns an empty string for an unknown name, so a caller cannot tell a missing parameter from
   ''' an empty one. Parameters must already be set, as ParseXml does.
   ''' </summary>
   Default Public ReadOnly Property ParameterValue(ByVal strParameterName As String) As String
      Get
         Dim parameter As SwParameter = Me.Parameters(strParameterName)
         If parameter Is Nothing Then
            Return String.Empty
         Else
            Return parameter.ParameterValue
         End If
      End Get
   End Property
   Public Property ParameterObjects As Collection
      Get
         Return (mvarParameterObjects)
      End Get
      Set(value As Collection)
         mvarParameterObjects = value
      End Set
   End Property
   Public Property Server As SwServer
      Get
         Return (mvarServer)
      End Get
      Set(value As SwServer)
         mvarServer = value
      End Set
   End Property
   ''' <summary>
   ''' Missing attributes become empty strings. An error from reading the parameters is left in
   ''' strError.
   ''' </summary>
   Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As SwConsoleScriptAction
      Dim conAction As New SwConsoleScriptAction
      conAction.Tag = SwXml.GetAttributeValue(xmlParent, "tag", "")
      conAction.Action = SwXml.GetAttributeValue(xmlParent, "action", "")
      conAction.Message = SwXml.GetAttributeValue(xmlParent, "message", "")
      conAction.ClassName = SwXml.GetAttributeValue(xmlParent, "class", "")
      conAction.AssemblyName = SwXml.GetAttributeValue(xmlParent, "assembly", "")
      ' Without an action attribute, the element name becomes the action, so an element named end
      ' with no attributes gives the action "end", which the runner treats as a stop.
      If conAction.Action = "" Then
         conAction.Action = xmlParent.Name
      End If
      ' The action is returned even if reading its parameters failed, so the caller must check
      ' strError, as SwConsoleScriptActionCollection.ParseXml does.
      conAction.Parameters = SwParameterCollection.ParseXml(xmlParent, strError, "parameter")
      Return conAction
   End Function

End Class
End Namespace
