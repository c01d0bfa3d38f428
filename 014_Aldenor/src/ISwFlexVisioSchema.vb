' Supplies the constants a Visio package reader needs: relationship type strings that link parts,
' content type strings that register parts, the main and relationships namespaces for LINQ to XML,
' and a namespace manager for XPath queries over the same XML.
Imports System.Xml.Linq

Public Interface ISwFlexVisioSchema

    ReadOnly Property VisioRelationshipDocument As String
    ReadOnly Property VisioRelationshipPages As String
    ReadOnly Property VisioRelationshipPage As String
    ReadOnly Property VisioRelationshipMasters As String
    ReadOnly Property VisioRelationshipMaster As String
    ReadOnly Property VisioRelationshipCustomProperties As String
    ReadOnly Property VisioRelationshipImage As String

    ReadOnly Property VisioContentTypeRelationships As String
    ReadOnly Property VisioContentTypeMasters As String
    ReadOnly Property VisioContentTypeMaster As String
    ReadOnly Property VisioContentTypePages As String
    ReadOnly Property VisioContentTypePage As String
    ReadOnly Property VisioContentTypeJpeg As String
    ReadOnly Property VisioContentTypePng As String

    ''' <summary>
    ''' An XNamespace joins with a local name to form an XName, as in VisioSchemaMain + "Page".
    ''' </summary>
    ReadOnly Property VisioSchemaMain As XNamespace
    ReadOnly Property VisioSchemaRelationships As XNamespace

    ReadOnly Property NamespaceManager As Xml.XmlNamespaceManager
End Interface
