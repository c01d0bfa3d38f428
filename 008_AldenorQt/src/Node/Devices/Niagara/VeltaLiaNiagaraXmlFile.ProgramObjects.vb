' Collects program nodes from a Niagara station tree and is compiled only when
' SWITCH_UNLOCK_SYSTEM is not defined. The public entry creates the list, and the private overload
' walks the tree depth-first, appending matches in document order.
#If Not SWITCH_UNLOCK_SYSTEM Then

Imports System
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Types
Imports Aldenor.Xml



Namespace Node.Devices.Niagara

Partial Public Class VeltaLiaNiagaraXmlFile

#Region " Device Block Specialist Node Classes and Sub-Classes "

#Region " Program Objects Class " '==========================================

    Public Class ProgramObjects

        ''' <summary>
        ''' Returns an empty list when nothing matches; xmlRoot itself is never tested, only its
        ''' descendants.
        ''' </summary>
        Public Shared Function GetProgramObjectNodes(ByVal xmlRoot As Global.System.Xml.XmlElement) As List(Of Global.System.Xml.XmlElement)
            Dim listNodes As New List(Of Global.System.Xml.XmlElement)
            GetProgramObjectNodes(xmlRoot, listNodes, 0)
            Return listNodes
        End Function

        Private Shared Sub GetProgramObjectNodes(ByVal xmlNode As Global.System.Xml.XmlElement, ByVal listNodes As List(Of Global.System.Xml.XmlElement), ByVal intIndent As Integer)
            Dim xmlChildNode As Global.System.Xml.XmlElement
            Dim strNodeClass As String

            ' Only child elements named "node" are examined or descended into, so program nodes
            ' under any other element name are not found. A matching program node is added, but
            ' its own children are not searched.
            For Each xmlChildNode In SwXml.GetChildElements(xmlNode)
                If xmlChildNode.Name = "node" Then
                    strNodeClass = SwXml.GetAttributeString(xmlChildNode, "class", "")
                    If strNodeClass = "tridium.apps.ProgramNode" Then
                        listNodes.Add(xmlChildNode)
                    Else
                        GetProgramObjectNodes(xmlChildNode, listNodes, intIndent + 1)
                    End If
                End If
            Next
        End Sub

    End Class

#End Region ' Program Objects Class

#End Region

End Class

End Namespace


#End If
