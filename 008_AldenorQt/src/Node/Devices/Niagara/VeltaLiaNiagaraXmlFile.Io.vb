' Creates input point nodes of three fixed control classes under a parent, all in the
' "coreRuntime" module with an empty description argument. Each returns the new node and passes
' back its properties element through xmlProperties.
Imports System.Xml
Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile
   Partial Public Class Io

      Public Shared Function CreateBinaryInputNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByRef xmlProperties As XmlElement) As XmlElement
         Return Node.CreateNode(xmlParent, strNodeName, "tridium.control.BinaryInputNode", "coreRuntime", intX, intY, "", xmlProperties)
      End Function

      Public Shared Function CreateBinaryInputNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal strActiveText As String, ByVal strInactiveText As String, ByRef xmlProperties As XmlElement) As XmlElement
         Dim xmlNewNxo As XmlElement = Node.CreateNode(xmlParent, strNodeName, "tridium.control.BinaryInputNode", "coreRuntime", intX, intY, "", xmlProperties)
         ' Text is written only when at least one label is non-empty. It goes into the
         ' xmlProperties element that Node.CreateNode has just filled in through the ByRef
         ' argument, so two empty labels leave the properties as CreateNode made them.
         If ((strActiveText <> String.Empty) OrElse (strInactiveText <> String.Empty)) Then
            Node.SetActiveInactiveText(xmlProperties, strActiveText, strInactiveText)
         End If
         Return xmlNewNxo
      End Function

      Public Shared Function CreateAnalogInputNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByRef xmlProperties As XmlElement) As XmlElement
         Return Node.CreateNode(xmlParent, strNodeName, "tridium.control.AnalogInputNode", "coreRuntime", intX, intY, "", xmlProperties)
      End Function

      Public Shared Function CreateMultistateInputNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByRef xmlProperties As XmlElement) As XmlElement
         Return Node.CreateNode(xmlParent, strNodeName, "tridium.control.MultistateInputNode", "coreRuntime", intX, intY, "", xmlProperties)
      End Function
   End Class


End Class
End Namespace
